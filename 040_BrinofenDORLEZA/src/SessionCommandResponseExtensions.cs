namespace Brinofen.DORLEZA
{
    /// <summary>
    /// What the producers record on a session command response (022's class holds no such member).
    /// </summary>
    internal static class SessionCommandResponseExtensions
    {
        /// <summary>Stores the text (an error message or a command document) as the response.</summary>
        public static void SetResponseXML(this SessionCommandResponse response, string responseXml)
        {
            response.Response = responseXml;
        }
    }
}
