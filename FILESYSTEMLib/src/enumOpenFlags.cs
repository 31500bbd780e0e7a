/*
 * Open options with power-of-two values, combinable with bitwise OR.
 */
namespace FILESYSTEMLib
{
    public enum enumOpenFlags
    {
        ofTransacted = 1,
        ofPaginate = 2,
        ofPreferXML = 4,
        ofEPUB = 8
    }
}
