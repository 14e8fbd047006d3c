using SessionCommandResponse = Brinofen.BusinessObjects.SessionCommandResponse;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.Data.LiveLink.Interfaces
{
    /// <summary>
    /// Remote session commands the server sends (requests) and the answers sent back (responses).
    /// </summary>
    public interface ISessionCommandRepository
    {
        SessionCommandRequest GetRequestByID(int sessionCommandID);
        SessionCommandResponse GetResponseByID(int sessionCommandResponseID);
        SessionCommandResponseList GetResponseListByCommandID(int sessionCommandID);
        bool InsertRequest(SessionCommandRequest request);
        bool InsertResponse(SessionCommandResponse response);
    }
}
