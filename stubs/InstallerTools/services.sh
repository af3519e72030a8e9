# Shared by the stand-ins for sc and net (sourced): the log that INSTALLER_TOOLS_LOG names (default
# ~/installer-tools.log) records every command asked, and the services known here are kept beside
# it in <log>.services, one "name state" line each (names in lower case, as Windows ignores case).
log="${INSTALLER_TOOLS_LOG:-$HOME/installer-tools.log}"
store="$log.services"
mkdir -p "$(dirname "$log")"; touch "$store"
record() { printf '%s\n' "$*" >> "$log"; }
state() { awk -v n="$(printf '%s' "$1" | tr 'A-Z' 'a-z')" '$1 == n { print $2 }' "$store"; }
set_state() {
  n="$(printf '%s' "$1" | tr 'A-Z' 'a-z')"
  awk -v n="$n" '$1 != n' "$store" > "$store.new"
  [ -n "$2" ] && printf '%s %s\n' "$n" "$2" >> "$store.new"
  mv "$store.new" "$store"
}
