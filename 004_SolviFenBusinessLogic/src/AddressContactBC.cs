/*
 * Forwards address contact searching, listing, inserting, updating and deleting unchanged to a
 * data access object, and returns its results as is, with no checks of its own.
 */
using SolviFen.DataAccess;
using SolviFen.BusinessEntities;

namespace SolviFen.BusinessLogic
{
    public class AddressContactBC
    {
        /// <summary>
        /// Each AddressContactBC creates its own instance, so separate objects never share one.
        /// </summary>
        private AddressContactDAC _dac = new AddressContactDAC();

        public AddressContact[] Search(string query)
        {
            return _dac.Search(query);
        }

        public AddressContact[] GetAll()
        {
            return _dac.GetAll();
        }

        public int Insert(AddressContact entity)
        {
            return _dac.Insert(entity);
        }

        public int Update(AddressContact entity)
        {
            return _dac.Update(entity);
        }

        public int Delete(AddressContact entity)
        {
            return _dac.Delete(entity);
        }
    }
}
