using System.Collections.Generic;

namespace DbCapAdmin
{
    /// <summary>
    /// A DbCapture profile as the server sends it: name, display name, field count, the fields
    /// (five entries each), state count, the states (three entries each).
    /// </summary>
    public class ProfileData
    {
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public List<FieldData> Fields { get; private set; }
        public List<dbcStateData> States { get; private set; }

        public ProfileData()
        {
            Name = DisplayName = "";
            Fields = new List<FieldData>();
            States = new List<dbcStateData>();
        }

        public void SetData(string[] strdata)
        {
            int ii = 0, n;
            Name = strdata[ii++];
            DisplayName = strdata[ii++];
            Fields.Clear();
            int count = int.TryParse(strdata[ii++], out n) ? n : 0;
            for (int j = 0; j < count; j++)
            {
                FieldData field = new FieldData();
                field.SetData(strdata, ref ii);
                Fields.Add(field);
            }
            States.Clear();
            count = ii < strdata.Length && int.TryParse(strdata[ii++], out n) ? n : 0;
            for (int j = 0; j < count; j++)
            {
                dbcStateData state = new dbcStateData();
                state.SetData(strdata, ref ii);
                States.Add(state);
            }
        }
    }
}
