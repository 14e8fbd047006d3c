/*
 * Declares the producer contracts. IPOSControlMessage is initialised with a DMC port and command
 * data and takes set-only operator and date values before SendMessage.
 */
using Brinofen.BusinessObjects.DORLEZA;
using System;

namespace Brinofen.DORLEZA.Producer
{
    public interface IPOSControlMessage
    {
        void Initialize(int dmcPort, MxCommandType type, MxCommandSource source, int messageID, MxParameterCollection parameterList);
        
        DateTime BusinessDate { set; }
        string Description { get; }
        void Dispose();
        string JobID { set; }
        DorlezaProducerMessageClass MsgClass { get; }
        int OperatorID { set; }
        string OperatorName { set; }
        string OperatorSSN { set; }
        DateTime PunchTime { set; }
        void SendMessage();
    }

    /// <summary>
    /// A disposable producer that exposes only its description and message class.
    /// </summary>
    public interface IDorlezaProducer : IDisposable
    {
        string Description { get; }
        DorlezaProducerMessageClass MsgClass { get; }
    }
}
