using System;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.DORLEZA;
using DMCCOMINTERFACELib;

namespace Brinofen.DORLEZA.Producer.DMC
{
    /// <summary>
    /// Producer counterpart of DorlezaConsumerErrorEventHandler, with a source parameter and error
    /// args.
    /// </summary>
    public delegate void DorlezaProducerErrorEventHandler(Object source, DorlezaProducerErrorEventArgs errorArgs);
}
