/*
 * A list of constraints addressed by field name, with a check of whether an option value satisfies
 * its constraint. The getter matches names exactly and returns null when none match. The setter
 * matches ignoring case and replaces the matching entry. For IsContainValue, "oneOf" accepts a
 * single allowed value, "listOf" requires every comma-separated part to be allowed, and any other
 * constraint type accepts anything.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class ConstraintInfoList:List<ConstraintInfo>
    {
        public ConstraintInfo this[string fieldName]
        {
            get
            {
                ConstraintInfo foundItem = null;

                foreach (ConstraintInfo item in this)
                {
                    if (item.FieldName == fieldName)
                    {
                        foundItem = item;

                        break;
                    }
                }
                return foundItem;
            }
            set
            {
                // If no name matches, index ends equal to Count, and the assignment throws
                // ArgumentOutOfRangeException, even on an empty list.
                int index = 0;
                foreach (ConstraintInfo item in this)
                {
                    if (item.FieldName.ToUpper().Equals(fieldName.ToUpper()))
                        break;
                    index++;
                }

                this[index] = value;
            }
        }

        public bool IsConstraintExisted(string fieldName)
        {
            return this.Exists(obj => obj.FieldName == fieldName);
        }

        /// <summary>
        /// A constraint for optionName must exist; otherwise foundConstraint is null and reading
        /// ConstraintType throws. Values are compared after trimming both sides.
        /// </summary>
        public bool IsContainValue(string optionName, string optionValue)
        {
            ConstraintInfo foundConstraint = this[optionName];
            if (foundConstraint.ConstraintType == "oneOf")
            {
                return foundConstraint.AvailableValues.Exists(v => v.Trim() == optionValue.Trim());
            }
            else if (foundConstraint.ConstraintType == "listOf")
            {
                // Only a comma after position 0 triggers splitting, so a value such as ",a" is
                // checked whole as one value. For example, with allowed values ["a","b"], "a, b"
                // splits into "a" and " b", both match after trimming, and the result is true;
                // "a,c" returns false on "c".
                if (optionValue.IndexOf(',') > 0)
                {
                    String[] values = optionValue.Split(',');
                    if (values.Length > 0)
                    {
                        for (int i = 0; i < values.Length; i++)
                        {
                            if (!foundConstraint.AvailableValues.Exists(v => v.Trim() == values[i].Trim()))
                            {
                                return false;
                            }
                        }
                    }
                    else
                    {
                        return false;
                    }

                }
                else
                {
                    return foundConstraint.AvailableValues.Exists(v => v.Trim() == optionValue.Trim());
                }
            }
            // Reached for constraint types other than oneOf and listOf, and for a listOf value
            // whose parts all matched.
            return true;
        }
    }
}
