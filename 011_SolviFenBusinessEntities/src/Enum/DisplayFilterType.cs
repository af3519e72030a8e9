/*
 * Fax-list display filters whose values are the distinct powers of two 1, 2 and 4.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum DisplayFilterType
    {
        MyFaxes = 1,
        OtherClientFaxes = 2,
        AllFaxes = 4
    }
}
