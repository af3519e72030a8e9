/*
 * Passes column property saving and listing straight through to a ColumnPropertyDAC that each
 * instance creates, adding no logic.
 */
using SolviFen.BusinessEntities;
using SolviFen.DataAccess;

namespace SolviFen.BusinessLogic
{
    public class ColumnPropertyBC
    {
        private ColumnPropertyDAC _dac = new ColumnPropertyDAC();

        public void SaveColumns(ColumnProperty[] columns)
        {
            _dac.SaveColumns(columns);
        }

        public ColumnProperty[] GetAll()
        {
            return _dac.GetAll();
        }
    }
}
