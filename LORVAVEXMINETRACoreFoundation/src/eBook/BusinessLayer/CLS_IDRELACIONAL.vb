Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
Public Class CLS_IDRELACIONAL
    ''' <summary>
    ''' Failures in either call are written to the console and then rethrown to the caller.
    ''' </summary>
    Public Shared Sub Save(ByVal cve_bloq As Integer, ByVal num_doc As Integer)
        Try
            ' Passes both keys straight to the data layer with no checks, so any validation
            ' happens there.
            DataLayer.CLS_IDRELACIONAL.GUARDAR_(cve_bloq, num_doc)
        Catch ex As Exception
            ' TargetSite names the method that actually threw, which may be inside the data layer
            ' rather than this Save.
            System.Console.WriteLine(("Error en el método " + ex.TargetSite.Name + ". Message: ") & ex.Message)
            ' A bare Throw keeps the original exception and stack trace for the caller.
            Throw
        End Try
    End Sub
    Public Shared Sub Update(ByVal cve_bloq As Integer, ByVal num_doc As Integer, ByVal cve_enc As Integer)
        Try
            ' cve_enc is passed alongside the same two keys that Save takes.
            DataLayer.CLS_IDRELACIONAL.ACTUALIZAR_(cve_bloq, num_doc, cve_enc)
        Catch ex As Exception
            System.Console.WriteLine(("Error en el método " + ex.TargetSite.Name + ". Message: ") & ex.Message)
            Throw
        End Try
    End Sub
End Class
End Namespace
