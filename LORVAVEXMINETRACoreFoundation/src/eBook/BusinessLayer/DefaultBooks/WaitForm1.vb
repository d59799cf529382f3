''' <summary>Wait form shown while the account catalogue is verified (blank placeholder).</summary>
Public Class WaitForm1
    Inherits System.Windows.Forms.Form
End Class
