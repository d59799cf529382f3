' Declares the CTRL_AVISOS class in Controls; it has no members.
Namespace Controls
Public Class CTRL_AVISOS

End Class
End Namespace
