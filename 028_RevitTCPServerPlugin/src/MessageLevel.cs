namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Error codes of the replies to the client: 0 done, -1 failed, 5 the file does not exist.
    /// </summary>
    public static class MessageLevel
    {
        public const int Ready = 0;
        public const int Error = -1;
        public const int Fatal = 5;
    }
}
