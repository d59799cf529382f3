' Loads, inserts and updates the product version row of the product table, and maps it between a
' DataRow and the CLS_ProductInfo entity. GetEntityObject reads the table and passes only its
' first row to ConvertToEntity. Insert and Update build SQL text from the entity and return a
' scalar from the same batch. On failure, each method writes to the console and rethrows a new
' Exception that carries only the prefixed message.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.ItemsAttributes
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace Welravia.DataLayer
''' <summary>
''' Reads and writes the product version row of the WelraviaProduct table.
''' </summary>
Public Class CLS_ProductInfo

  ''' <summary>
  ''' The connection string comes from the global configuration only when it is set and non-empty;
  ''' otherwise ConnectionString stays Nothing until a caller assigns it.
  ''' </summary>
  Sub New()

    If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString) Then
      ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString
    End If

  End Sub

  Public Property ConnectionString As String

  Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo

    Try

      Dim strSQLGetItems = String.Format("SELECT * FROM {0} ", WelraviaProduct.TableName)

      Dim Table As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQLGetItems, Me.ConnectionString)
      Dim ProductInfo As EntityObjects.CLS_ProductInfo
      ' Only the first row is mapped, so any further rows are ignored. An empty or missing table
      ' yields an entity with an empty version rather than Nothing.
      If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
        ProductInfo = ConvertToEntity(Table.Rows(0))
      Else
        ProductInfo = New EntityObjects.CLS_ProductInfo With {.WelraviaVersion = String.Empty}
      End If

      Return ProductInfo

    Catch ex As Exception

      Dim ErrorMsg As String = String.Format("CLS_ProductInfo.GetEntityObject >> {0}", ex.Message)
      System.Console.WriteLine(ErrorMsg)
      ' The new exception keeps the message but not the inner exception, so callers lose the
      ' original type and stack trace.
      Throw New Exception(ErrorMsg)
    End Try


  End Function

  Private Function ConvertToEntity(ByVal temp As DataRow) As EntityObjects.CLS_ProductInfo
    Try
      Dim ProductInfo As New EntityObjects.CLS_ProductInfo
      Dim bmp As EntityObjects.CLS_ProductInfo
      ' A Nothing row returns a fresh entity with default values instead of failing.
      Dim HasData As Boolean = (temp IsNot Nothing)

      If HasData Then

        bmp = ProductInfo

        'Id --> identificador locacion de residuo.
        If Not IsDBNull(temp(WelraviaProduct.Id)) Then bmp.Id = temp(WelraviaProduct.Id)
        ' Unlike Id, the version is not checked for DBNull: a null becomes an empty string through
        ' ToString, and surrounding spaces are trimmed.
        bmp.WelraviaVersion = temp(WelraviaProduct.WelraviaVersion).ToString().Trim()

        bmp = Nothing

      End If

      Return ProductInfo


    Catch ex As Exception

      Dim ErrorMsg As String = String.Format("CLS_ProductInfo.GetEntityObject >> {0}", ex.Message)
      System.Console.WriteLine(ErrorMsg)
      Throw New Exception(ErrorMsg)
    End Try

  End Function

  Public Function Insert(ByVal ProductInfo As EntityObjects.CLS_ProductInfo) As Integer

    Try
      If ProductInfo Is Nothing Then
        Throw New Exception(Constantes.Msg_EmptyObjectAnomaly)
      End If

      With ProductInfo
        Dim strInsert As New StringBuilder

        strInsert.Append(String.Format("INSERT INTO {0}  ({1}) ", WelraviaProduct.TableName, WelraviaProduct.WelraviaVersion))
        ' Single quotes are doubled so the version fits inside the literal, e.g. 1.2'b is written
        ' as '1.2''b'.
        strInsert.Append(String.Format(" values('{0}') ", Replace(.WelraviaVersion, "'", "''")))
        strInsert.Append("; SELECT SCOPE_IDENTITY() ")

        ' The batch returns the new row's identity through SCOPE_IDENTITY, converted to Integer on
        ' return.
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(strInsert.ToString, Me.ConnectionString)
      End With

    Catch ex As Exception
      Dim ErrorMsg As String = String.Format("CLS_ProductInfo.insert >> {0}", ex.Message)
      System.Console.WriteLine(ErrorMsg)
      Throw New Exception(ErrorMsg)
    End Try

  End Function

  Public Function Update(ByVal ProductInfo As EntityObjects.CLS_ProductInfo) As Integer

    Try
      If ProductInfo Is Nothing Then
        Throw New Exception(Constantes.Msg_EmptyObjectAnomaly)
      End If

      With ProductInfo
        Dim strUpdate As New StringBuilder


        strUpdate.Append(String.Format("UPDATE {0} set  {1} = '{2}' ", WelraviaProduct.TableName, WelraviaProduct.WelraviaVersion, LORVAVEX.EVRERA.Funciones.sqlEscape(ProductInfo.WelraviaVersion)))
        ' The row is matched on the entity's Id; an Id with no row changes nothing.
        strUpdate.Append(String.Format(" where {0}={1} ", WelraviaProduct.Id, ProductInfo.Id))
        ' @@ROWCOUNT makes the result the number of rows updated, so 0 tells the caller that no
        ' row matched.
        strUpdate.Append("; SELECT @@ROWCOUNT ")
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(strUpdate.ToString, Me.ConnectionString)

      End With

    Catch ex As Exception
      Dim Msg As String = String.Format("CLS_ProductInfo.Update >> {0}", ex.Message)
      System.Console.WriteLine(Msg)
      Throw New Exception(Msg)
    End Try

  End Function


End Class
End Namespace
