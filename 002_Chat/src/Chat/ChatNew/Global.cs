namespace Chat.ChatNew
{
    /// <summary>
    /// The one chat engine of the site, shared by every request of the chat pages and the chat
    /// server page (Global.Engine).
    /// </summary>
    public static class Global
    {
        public static readonly ChatEngine.IChatEngine Engine = new ChatEngine.ChatEngine();
    }
}
