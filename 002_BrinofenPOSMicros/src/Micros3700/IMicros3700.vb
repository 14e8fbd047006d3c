' Declares one contract: adding an entity identified by an integer id.
Namespace Micros3700
Public Interface IMicros3700
    Sub Add(ByVal entityId As Integer)
End Interface
End Namespace
