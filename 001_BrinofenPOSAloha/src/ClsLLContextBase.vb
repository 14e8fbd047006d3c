''' <summary>
''' Base of the Aloha V2 import (AlohaV2.GrindData.vb inherits it). The import's own partial
''' files hold all it does; no member of a base is called, so the base declares none.
''' </summary>
Public MustInherit Class ClsLLContextBase
End Class
