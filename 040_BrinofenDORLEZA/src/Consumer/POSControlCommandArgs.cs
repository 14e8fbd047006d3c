using System;
using Brinofen.BusinessObjects.DORLEZA;

namespace Brinofen.DORLEZA.Consumer
{
    /// <summary>
    /// Immutable event data: all three values are set once in the constructor and exposed
    /// read-only.
    /// </summary>
    public class POSControlCommandArgs : EventArgs
    {
        private Command      _posCommand;
        private MxCommandSource _source;
        private MxCommandType   _type;

        /// <summary>
        /// Command.
        /// </summary>
        public Command POSCommand
        {
            get { return _posCommand; }
        }

        /// <summary>
        /// Where the command came from (eg from a terminal).
        /// </summary>
        public MxCommandSource Source
        {
            get { return _source; }
        }

        /// <summary>
        /// Xml Data or MxCommand (eg TurnDecisionOff)
        /// </summary>
        public MxCommandType Type
        {
            get { return _type; }
        }

        /// <summary>
        /// Values are stored exactly as passed, with no null or range checks on the command.
        /// </summary>
        public POSControlCommandArgs(Command posCommand, MxCommandSource source, MxCommandType type)
        {
            _posCommand = posCommand;
            _source = source;
            _type = type;
        }
    }
}
