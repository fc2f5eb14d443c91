namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// Position of an item in the tree.
    /// </summary>
    public class IndexTableParams
    {
        public int Id;
        public int ParentId;
        public int OrderNum;
        public string Type;
    }
}
