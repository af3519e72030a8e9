Imports System.Diagnostics
Imports System.IO

Namespace JALVERIA.Tests

    ''' <summary>
    ''' Each test runs the host program on fresh sign-in and archive stores (admin / admin, environment
    ''' Live, the archive's shipped document types) and reads the lines it prints.
    ''' </summary>
    Public Class JalveriaTests

        ''' <summary>
        ''' Runs this assembly under mono as the host program, with the job name as its argument,
        ''' and collects what it prints.
        ''' </summary>
        Private Shared Function Run(ByVal job As String) As List(Of String)
            Dim self As String = GetType(JalveriaTests).Assembly.Location
            ' A new folder for each run, holding the sign-in and archive stores passed by
            ' environment variable, so no test sees another's saved mappings.
            Dim store As String = Path.Combine(Path.GetTempPath(), "JalveriaTests" & Guid.NewGuid().ToString("N"))
            Dim psi As New ProcessStartInfo("mono", """" & self & """ " & job)
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.WorkingDirectory = Path.GetDirectoryName(self)
            psi.EnvironmentVariables("DBLOGIN_STORE") = Path.Combine(store, "DbLogin")
            psi.EnvironmentVariables("DBARCHIVE_STORE") = Path.Combine(store, "DbArchive")
            Dim lines As New List(Of String)
            Try
                Using p As Process = Process.Start(psi)
                    Dim line As String = p.StandardOutput.ReadLine()
                    Do Until line Is Nothing
                        ' Keeps only the host's "name=value" lines and drops all other output.
                        If line.Contains("=") Then lines.Add(line)
                        line = p.StandardOutput.ReadLine()
                    Loop
                    p.WaitForExit()
                End Using
            Finally
                ' In Finally, so the stores are deleted even when starting or reading the process
                ' throws.
                If Directory.Exists(store) Then Directory.Delete(store, True)
            End Try
            Return lines
        End Function

        <Fact()> _
        Public Sub AddEditSave_RoundTripsThroughTheSettings()
            ' The edited SENDER mapping keeps its place with SUBJECT, and the added RECIPIENT
            ' mapping follows it both in the stored XML and after the reload.
            Assert.Equal(New String() {"listed=LETTER.SENDER:SENDER",
                "stored=<DbArchive><CONFIGURATION><EmailMappings><EmailMapping><Table>LETTER</Table><Field>SENDER</Field><Email>SUBJECT</Email></EmailMapping>" &
                "<EmailMapping><Table>LETTER</Table><Field>RECIPIENT</Field><Email>RECIPIENT</Email></EmailMapping></EmailMappings></CONFIGURATION></DbArchive>",
                "reloaded=LETTER.SENDER:SUBJECT LETTER.RECIPIENT:RECIPIENT"}, Run("AddEditSave"))
        End Sub

        <Fact()> _
        Public Sub Save_KeepsANameWithAnAmpersand()
            Assert.Equal(New String() {"reloaded=LETTER.P&L:SUBJECT"}, Run("SaveAmpersand"))
        End Sub

        <Fact()> _
        Public Sub AddForm_OffersNeitherMappedNorBlobFields()
            ' Takes the first printed line, removes its "offered=" prefix and splits the field
            ' names on spaces; SENDER is already mapped by the seeded settings.
            Dim offered As New List(Of String)(Run("Offers")(0).Substring("offered=".Length).Split(" "c))
            Assert.Contains("RECIPIENT", offered)
            Assert.DoesNotContain("SENDER", offered)
            Assert.DoesNotContain("BLOB", offered)
        End Sub
    End Class
End Namespace
