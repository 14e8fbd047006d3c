/*
 * Carries a finished sequence's MxData, with its source and type, to FinalSuccessEvent and
 * FinalFailureEvent subscribers; all three fields are set once in the constructor and only read
 * afterwards.
 */
using System;
using Brinofen.BusinessObjects.DORLEZA;

namespace Brinofen.DORLEZA.Consumer
{
    public class POSControlResultArgs : EventArgs
    {
        private MxData _posData;
        private MxCommandSource _source;
        private MxCommandType _type;

        public MxData POSData
        {
            get { return _posData; }
        }

        public MxCommandSource Source
        {
            get { return _source; }
        }

        public MxCommandType Type
        {
            get { return _type; }
        }

        public POSControlResultArgs(MxData posData, MxCommandSource source, MxCommandType type)
        {
            _posData = posData;
            _source = source;
            _type = type;
        }
    }
}
