Imports LORVAVEX.EVRERA

Namespace eBook.DataLayer
Public Class CLS_NOTAS

    '***
    'Descripcion:Clase para manipular las notas sobre los documentos ahorrados en documents

#Region "Declaración Variables Globales"

    '1.Id:Código primario de la tabla NOTAS
    Public Property Id As Integer

    '2.TabName: Nombre de la tabla donde se encuentran los documentos
    Public Property TabName As String = String.Empty

    '3.Num_Doc:Número del documento al que corresponde la nota
    Public Property Num_Doc As Integer

    '4.Nota: Texto de la nota sobre el documento
    Public Property Nota As String

#End Region

    Public Sub New()

    End Sub
    Public Sub New(ByVal TabName As String, ByVal Num_doc As Integer)
        Call Get_Data(TabName, Num_doc)
    End Sub
#Region "Funciones de Acceso a datos"


    ''' <summary>
    ''' Función que Inserta UNA Nota
    ''' </summary>
    ''' <returns>retorna el resultado de la consulta, -1 si hubo errores</returns>
    Public Function Insert() As Integer

        Try
            Dim Sql As String = "Insert into Notas (TabName, Num_Doc , Nota ) Values('" & Replace(_TabName, "'", "''") & "', " & _Num_Doc & ", N'" & ModFunciones.sqlEscape(_Nota) & "')"
            Dim Res As Integer
            Res = DataAccess.SqlHelper.ExecuteScalar(Sql, [GLOBAL].CONFIG.SystemConnectionString)
            Return Res

        Catch ex As Exception

            Console.WriteLine("Error en la función" & ex.TargetSite.Name & " Descripción: " & ex.Message)
            Return -1

        End Try
    End Function

    ''' <summary>
    ''' Función que actualiza el valor de la nota de referencia
    ''' </summary>
    ''' <returns>retorna el resultado de la consulta, -1 si hubo errores</returns>
    Public Function Update() As Integer

        Try
            Dim Sql As String = "Update Notas set Nota=N'" & ModFunciones.sqlEscape(_Nota) & "' Where TabName = '" & Replace(_TabName, "'", "''") & "' and Num_doc=" & _Num_Doc & ""
            Dim res As Integer
            res = DataAccess.SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.SystemConnectionString)
            Return res
        Catch ex As Exception
            Console.WriteLine("Error en la función" & ex.TargetSite.Name & " Descripción: " & ex.Message)
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Funcion que obtiene las notas  basados en numdoc
    ''' </summary>
    ''' <param name="numDoc">Numero del documento a buscar</param>
    Private Sub Get_Data(ByVal TabName As String, ByVal numDoc As Integer)
        Try
            Dim Sql As String = "Select * from Notas Where TabName = '" & Replace(TabName, "'", "''") & "' and Num_doc=" & numDoc
            Dim Tabla As DataTable
            Dim bRes As Boolean
            Tabla = DataAccess.SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.SystemConnectionString)
            If Not Tabla Is Nothing Then
                bRes = Tabla.Rows.Count > 0
            Else
                bRes = False
            End If

            If bRes = True Then
                _Id = Tabla.Rows(0)("Id")
                _TabName = Tabla.Rows(0)("TabName").ToString.Trim
                If Not IsDBNull(Tabla.Rows(0)("Num_Doc")) Then
                    _Num_Doc = Tabla.Rows(0)("Num_Doc")
                End If
                _Nota = Tabla.Rows(0)("Nota").ToString.Trim
            End If

        Catch ex As Exception
            Console.WriteLine("Error en la función" & ex.TargetSite.Name & " Descripción: " & ex.Message)
            Throw
        End Try
    End Sub
#End Region


End Class
End Namespace
