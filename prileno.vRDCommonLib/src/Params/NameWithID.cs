/*
 * Pairs a name with an integer id, and the constructor sets both fields.
 */
namespace prileno.vRDCommonLib.Params
{
    public class NameWithID
    {
        public string Name;
        public int Id;

        public NameWithID(string name, int id)
        {
            Name = name;
            Id = id;
        }
    }
}
