namespace Brinofen.DORLEZA.Consumer.DMC
{
    /// <summary>
    /// DorlezaConsumerServer's KeepAlive restarts only from Stopped; other values leave it idle.
    /// </summary>
    public enum ConsumerServerStatus
    {
        NotInitialised = 0,         //just created
        Initialised = 1,            //created, ready to start
        Starting = 2,               //in the process of starting
        Running = 3,                //successfuly started
        Stopping = 4,               //in the process of stopping
        Stopped = 5,                //successfuly stopped
        Unknown = 6                 //something above didn't happen
    }
}
