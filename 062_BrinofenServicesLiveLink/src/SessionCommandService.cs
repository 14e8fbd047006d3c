/*
 * A static facade that forwards session command requests and responses to the
 * ISessionCommandRepository obtained from IocContainer. Reads fetch a request or response by ID,
 * or all responses for a command ID, and inserts return the repository's bool. No state is held
 * between calls.
 */
using System.Xml.Serialization;

using Brinofen.BusinessObjects.LiveLink;
using SessionCommandResponse = Brinofen.BusinessObjects.SessionCommandResponse;
using Brinofen.Data.LiveLink;
using Brinofen.Data.LiveLink.Interfaces;

using Brinofen.Common;

namespace Brinofen.Services.LiveLink
{
    public static class SessionCommandService
    {
        public static SessionCommandRequest GetRequestByID(int sessionCommandID)
        {
            // Every method resolves the repository on each call instead of keeping it in a field,
            // so each call goes to whatever the container hands back at that moment.
            return IocContainer.Resolve<ISessionCommandRepository>().GetRequestByID(sessionCommandID);
        }

        public static SessionCommandResponse GetResponseByID(int sessionCommandResponseID)
        {
            return IocContainer.Resolve<ISessionCommandRepository>().GetResponseByID(sessionCommandResponseID);
        }

        public static SessionCommandResponseList GetResponseListByCommandID(int sessionCommandID)
        {
            return IocContainer.Resolve<ISessionCommandRepository>().GetResponseListByCommandID(sessionCommandID);
        }

        public static bool InsertRequest(SessionCommandRequest request)
        {
            return IocContainer.Resolve<ISessionCommandRepository>().InsertRequest(request);
        }

        public static bool InsertResponse(SessionCommandResponse response)
        {
            return IocContainer.Resolve<ISessionCommandRepository>().InsertResponse(response);
        }
    }
}
