using System;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    /// <summary>
    /// DorlezaConsumerServer re-raises results with itself as sender, passing the args unchanged.
    /// </summary>
    public delegate void DorlezaConsumerResultEventHandler(Object sender, DorlezaConsumerResultEventArgs resultArgs);
}
