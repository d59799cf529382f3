Imports System.Net.Mail

Partial Module EnvioEmail

End Module
