namespace GARRAVEX.ClTo_G
{
    /// <summary>
    /// Values of the catalogue column Mode that mark archive (GDB) nodes, read by the tree icon rules
    /// (GARRAVEX.ICO.GetCreat). 50 is the archive category and 51 its event archives, as the other icon
    /// and tree rules of the program read them; Newpig and SubEventRebut are named by no other code, so
    /// they take the next free values.
    /// </summary>
    public class GDBValue
    {
        public enum NrGdbType : short
        {
            Archive = 50,
            Event = 51,
            SubEvent = 51,
            Newpig = 52,
            SubEventRebut = 53,
        }
    }
}
