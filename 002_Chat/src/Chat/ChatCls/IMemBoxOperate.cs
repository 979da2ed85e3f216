namespace Chat.ChatCls
{
    /// <summary>
    /// The board operations of the in-memory chat board, implemented by MemBoxOperate. No code
    /// calls a member through this interface.
    /// </summary>
    public interface IMemBoxOperate
    {
    }
}
