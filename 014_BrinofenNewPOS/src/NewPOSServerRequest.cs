/*
 * Defines MxServerRequest, one marshalled block that carries a request type and response code
 * together with both a CMUData and an INIConfiguration payload, plus enums naming their numeric
 * values.
 */
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS
{
    enum MxResponseCode
    {
        MXRESPONSE_SUCCESS = 1,
        MXRESPONSE_TRANSMISSION_ERROR = -1,
        MXRESPONSE_REQUEST_NOTIMPLEMENTED = 2,
        MXRESPONSE_REQUEST_UNHANDLED = 3,
    }

    enum MxRequestType
    {
        MXREQUEST_CMU_REQUEST = 1,
        MXREQUEST_INI_CONFIGURATION = 2,
        MXREQUEST_SEND_COMMAND = 3,
    }

    struct MxServerRequest
    {
        internal int RequestType;
        internal int ResponseCode;
        internal CMUData CMU;
        internal INIConfiguration INI;
    }
}
