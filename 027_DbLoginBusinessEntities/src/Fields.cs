/*
 * A list of FieldInfo addressed by field name. The getter matches names exactly and returns null
 * when none match. The setter matches ignoring case; when nothing matches, index ends equal to
 * Count and the assignment throws ArgumentOutOfRangeException.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class Fields:List<FieldInfo>
    {
        public FieldInfo this[string fieldName]
        {
            get
            {
                FieldInfo foundItem = null;

                foreach (FieldInfo item in this)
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
                int index = 0;
                foreach (FieldInfo item in this)
                {
                    if (item.FieldName.ToUpper().Equals(fieldName.ToUpper()))
                        break;
                    index++;
                }

                this[index] = value;
            }
        }
    }
}
