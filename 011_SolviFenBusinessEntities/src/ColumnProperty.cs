namespace SolviFen.BusinessEntities
{
    /// <summary>
    /// One column's layout. Each member matches a SETTINGS_COLUMN_* key in SolviFenConstants by name.
    /// </summary>
    public class ColumnProperty
    {
        string _colName;
        int _colSize;
        bool _colVisible;
        int _colPosition;

        public string Name
        {
            get { return _colName; }
            set { _colName = value; }
        }

        public int Size
        {
            get { return _colSize; }
            set { _colSize = value; }
        }

        public bool Visible
        {
            get { return _colVisible; }
            set { _colVisible = value; }
        }

        public int Position
        {
            get { return _colPosition; }
            set { _colPosition = value; }
        }
    }
}
