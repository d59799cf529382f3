' Keeps a session id and stores named string variables under it, with one header record per
' session and one detail record per variable name. The parameterless constructor opens a new
' header, and the other constructor adopts an existing id. getVar and putVar then read and upsert
' details, and closeSession deletes the details before the header.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA

Namespace eBook.BusinessLayer
Public Class CLS_SESS_VARS

    ''' <summary>
    ''' Held as text although integers are assigned to it; with Option Strict Off, an id of 42 is
    ''' stored as "42" and turned back with CInt where it is used.
    ''' </summary>
    Private Property currentSessionId() As String

    Public Sub New()

        Me.createSession()

    End Sub
    ''' <summary>
    ''' Adopts the id without checking that a header exists; text CInt cannot convert, such as
    ''' "abc", leaves the id as "0".
    ''' </summary>
    Public Sub New(ByVal sessionid As String)
        Dim tmpId As Integer

        If sessionid Is Nothing Then
            Me.currentSessionId = 0
        End If
        Try

            tmpId = CInt(sessionid)

            Me.currentSessionId = tmpId
        Catch
            Me.currentSessionId = 0
        End Try


    End Sub

    ''' <summary>
    ''' Inserts a header dated today with the current user's initials and status 1. The returned id
    ''' is kept only when positive, so a failed insert leaves the id unset.
    ''' </summary>
    Private Sub createSession()
        Dim newSess As CLS_SESSVARS_HDR
        Dim ID As Integer
        Dim success As Boolean

        Try

            newSess = New CLS_SESSVARS_HDR
            newSess.Create_Date = Today
            newSess.Create_User = [GLOBAL].gUsuario.Iniciales
            newSess.Session_Status = 1
            ID = newSess.Insert()

            success = ID > 0

            If success Then Me.currentSessionId = ID


        Catch ex As Exception
            Console.WriteLine("Clsess_var/create :" & ex.Message)
        End Try
    End Sub

    Public Sub closeSession()
        Dim sessionHead As CLS_SESSVARS_HDR
        Dim validSession As Boolean
        Try

            ' Nothing is deleted unless the id is present, numeric and positive, so an unset id or
            ' an adopted "0" is left alone.
            validSession = Not (currentSessionId Is Nothing) AndAlso IsNumeric(currentSessionId) AndAlso CInt(Me.currentSessionId) > 0

            If validSession Then
                CLS_SESSVARS_DET.ClearVariables(CInt(Me.currentSessionId))

                sessionHead = New CLS_SESSVARS_HDR(CInt(Me.currentSessionId))
                sessionHead.Delete()

            End If
        Catch ex As Exception
            Console.WriteLine("closeSession_ERR:" & ex.TargetSite.Name & " - " & ex.Message)
        End Try
    End Sub

    Function getVar(ByVal varName As String, ByRef found As Boolean) As String
        Dim search As CLS_SESSVARS_DET
        Dim tmpResult As String
        Dim exists As Boolean

        Try

            search = New CLS_SESSVARS_DET(CInt(currentSessionId), varName)
            ' A positive Session_Id on the loaded detail means the name exists in this session;
            ' otherwise found is False and an empty string is returned.
            exists = search.Session_Id > 0
            If exists Then
                found = True
                tmpResult = search.Var_Value
            Else
                found = False
                tmpResult = String.Empty
            End If


        Catch ex As Exception
            Console.WriteLine("getVar_ERR:" & ex.TargetSite.Name & " - " & ex.Message)
            tmpResult = String.Empty
        End Try

        Return tmpResult
    End Function


    Function putVar(ByVal varName As String, ByVal varValue As String) As Boolean
        Dim success As Boolean

        Dim exists As Boolean
        Dim search As CLS_SESSVARS_DET
        Dim variable As CLS_SESSVARS_DET

        Try

            ' The lookup by session and name is itself the record that gets written.
            ' putVar("X","1") followed by putVar("X","2") inserts once, then updates.
            search = New CLS_SESSVARS_DET(CInt(currentSessionId), varName)

            Dim tmp = search
            variable = tmp
            variable.Var_Name = varName
            variable.Var_Value = varValue

            exists = variable.Session_Id > 0

            If exists Then
                variable.Update()
            Else
                variable.Session_Id = CInt(Me.currentSessionId)
                variable.Insert()
            End If

            ' Stays False if any earlier step throws.
            success = True

            variable = Nothing

        Catch ex As Exception

            Console.WriteLine("putVar_ERR:" & ex.TargetSite.Name & " - " & ex.Message)

        End Try

        Return success

    End Function

    Function getSessionId() As String
        If (Me.currentSessionId Is Nothing) Then
            Return String.Empty
        End If
        Return Me.currentSessionId.Trim
    End Function
End Class
End Namespace
