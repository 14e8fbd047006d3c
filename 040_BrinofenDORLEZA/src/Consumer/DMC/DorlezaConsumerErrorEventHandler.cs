/*
 * Signature of error callbacks: the raising object plus DorlezaConsumerErrorEventArgs.
 */
using DMCCOMINTERFACELib;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    public delegate void DorlezaConsumerErrorEventHandler(object sender, DorlezaConsumerErrorEventArgs args);
}
