' Wraps one note record, CLS_NOTAS, that is identified by a table name and a document number. The
' two-argument constructor loads the note into the public properties. Save then updates the loaded
' record, or inserts a new one built from TableName, Num_Doc and Note.
Imports System.Diagnostics
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Namespace eBook.BusinessLayer
    Public Class CLS_Notes


#Region "Instance Properties"

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Dim m_CLS_NOTAS As CLS_NOTAS
        ''' <summary>
        ''' Nombre de tabla que la almacena
        ''' </summary>
        Public Property TableName() As String = String.Empty
        ''' <summary>
        ''' Numero de registro para obtener su nota
        ''' </summary>
        Public Property Num_Doc() As Integer
        ''' <summary>
        ''' Nota
        ''' </summary>
        Public Property Note() As String = String.Empty
#End Region
#Region "Constuctor"
        Public Sub New()
        End Sub
        Public Sub New(ByVal TableName As String, ByVal Num_Doc As Integer)
            GetNota(TableName, Num_Doc)
        End Sub
        Private Sub GetNota(ByVal TableName As String, ByVal Num_Doc As Integer)
            Try
                ' With a blank table name or a Num_Doc of 0 or less, nothing is loaded. The
                ' constructor's arguments are not copied into the properties, so TableName stays
                ' empty and Num_Doc stays 0.
                If TableName IsNot Nothing AndAlso Not TableName.Trim = String.Empty AndAlso Num_Doc > 0 Then
                    m_CLS_NOTAS = New CLS_NOTAS(TableName, Num_Doc)
                    ' When no note is found, the properties keep their empty defaults. The caller
                    ' must set TableName and Num_Doc before Save can insert.
                    If m_CLS_NOTAS.Id > 0 Then
                        Me.TableName = m_CLS_NOTAS.TabName
                        Me.Num_Doc = m_CLS_NOTAS.Num_Doc
                        Me.Note = m_CLS_NOTAS.Nota
                    End If
                End If
            Catch ex As Exception
                ' Errors are logged and rethrown, so no object is left that looks like an unsaved note.
                Console.WriteLine("CLS_Notes.GetNota: " + ex.TargetSite.Name + " " + ex.Message)
                Throw
            End Try
        End Sub
#End Region
#Region "Save Update"
        ''' <summary>
        ''' Almacena la nota
        ''' </summary>
        ''' <returns>Num_Doc</returns>
        Public Function Save() As Integer
            Try
                If Me.Note IsNot Nothing Then
                    ' Update is chosen over insert whenever a loaded record carries a table name
                    ' and a positive number.
                    If m_CLS_NOTAS IsNot Nothing AndAlso m_CLS_NOTAS.TabName IsNot Nothing AndAlso Not m_CLS_NOTAS.TabName.Trim = String.Empty AndAlso m_CLS_NOTAS.Num_Doc > 0 Then
                        m_CLS_NOTAS.Nota = Me.Note
                        Return m_CLS_NOTAS.Update()
                    ElseIf Me.TableName IsNot Nothing AndAlso Not Me.TableName.Trim = String.Empty AndAlso Me.Num_Doc > 0 Then
                        m_CLS_NOTAS = New CLS_NOTAS
                        With m_CLS_NOTAS
                            .Nota = Me.Note
                            .Num_Doc = Me.Num_Doc
                            .TabName = Me.TableName
                            Return .Insert
                        End With
                    Else
                        Console.WriteLine("Acción inválida: no se puede eliminar una nota sin especificar el Num_Doc")
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine("CLS_Notes.Save: " + ex.TargetSite.Name + " " + ex.Message)
            End Try
        End Function
#End Region
    End Class
End Namespace
