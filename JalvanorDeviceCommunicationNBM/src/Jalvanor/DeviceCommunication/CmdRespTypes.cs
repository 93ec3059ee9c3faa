/*
 * Declares the parse-error and response-handler callbacks and four command/response groups
 * numbered 0 to 3.
 */
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.DeviceCommunication
{
    public delegate void ParseErrorDelegate();
    public delegate void ResponseHandlerDelegate(CResponse Resp);

    public enum teCmdRespGroup {
        WITHOUT_RESP =  0,
        NORMAL_RESP = 1,
        CYCLIC_RESP = 2,
        LONG_RESP = 3,
    };
}
