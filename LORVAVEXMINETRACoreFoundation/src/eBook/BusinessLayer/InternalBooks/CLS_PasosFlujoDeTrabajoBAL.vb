' Wraps the workflow-step data-access class in a business layer and registers it as an internal
' book through the IInternalBook members. Most queries, plus Save and Delete, go straight to the
' shared myBD instance, whose connection string the ConnectionString property reads and writes.
' The GetEntityObject family instead creates its own data-access instance on each call and turns
' any failure into a new Exception with a formatted message. GetTemplateFieldStruct describes the
' book's seven template fields, placing them in a vertical column with rising tab order.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_PasosFlujoDeTrabajoBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

#Region "Constants"
        ''' <summary>
        ''' Returned unchanged by the BookName, BookDescription and Version properties, so these
        ''' constants are the values the IInternalBook contract exposes.
        ''' </summary>
        Public Const m_BookName As String = "iPasosFlujoDeTrabajo"
        Public Const m_BookDescription As String = "Configuración de los Pasos del Flujo de Trabajo."
        Public Const m_Version As String = "4.0.9.8"
        Public Const SubSetName As String = "SubSet-iPasosFlujoDeTrabajo"
#End Region

#Region "Variables"
        ''' <summary>
        ''' Shared data-access instance used by ConnectionString, Save, Delete, GetEntityObject_dr
        ''' and the help, filter and permission queries.
        ''' </summary>
        Private myBD As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL
        ''' <summary>
        ''' Returned by FixedHeaderTable; being a constant, every instance reports a fixed header
        ''' table.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Passes through to myBD with no copy held here, so a value set here reaches only the
        ''' calls that go through myBD.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return myBD.ConnectionString
            End Get
            Set(value As String)
                myBD.ConnectionString = value
            End Set
        End Property
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()

        End Sub
#End Region

#Region "Metodos"

        ''' <summary>
        ''' The read methods from here to GetEntityObject() share one pattern: a fresh data-access
        ''' object per call, and on any exception the message is formatted into
        ''' m_ANReadingException, written to the console and thrown again as a plain Exception that
        ''' carries only that text.
        ''' </summary>
        Public Function GetEntityObject_dt(ByVal Id As Integer) As DataTable

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObject_dt(Id)

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function GetEntityObject_dt() As DataTable

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObject_dt

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' The parameter is passed as the single key to the data layer's GetEntityObject overload;
        ''' this method adds only the error wrapping.
        ''' </summary>
        Public Function GetEntityObject(ByVal IdCiclo As Integer) As EntityObjects.InternalBooks.CLS_PasosFlujoDeTrabajoInfo

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObject(IdCiclo)

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function GetEntityObjectByNumDoc(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_PasosFlujoDeTrabajoInfo

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObjectByNumDoc(Id)

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Finds a step by its position (Paso) within a given cycle; argument order matches the
        ''' data-layer call, step first and cycle second.
        ''' </summary>
        Public Function GetEntityObjectByOrdenPaso(ByVal Paso As Integer, ByVal IdCiclo As Integer) As EntityObjects.InternalBooks.CLS_PasosFlujoDeTrabajoInfo

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObjectByOrdenPaso(Paso, IdCiclo)

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function GetEntityObject() As EntityObjects.InternalBooks.CLS_PasosFlujoDeTrabajoInfo

            Try
                Dim MyDB As New DataLayer.InternalBooks.CLS_PasosFlujoDeTrabajoDAL

                Return MyDB.GetEntityObject

            Catch ex As Exception
                Dim msg As String = String.Format(m_ANReadingException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Maps one DataRow to an entity through myBD, with no try block, so data-layer exceptions
        ''' reach the caller unchanged.
        ''' </summary>
        Public Function GetEntityObject_dr(row As DataRow) As CLS_PasosFlujoDeTrabajoInfo
            Return Me.myBD.GetEntityObject_dr(row)
        End Function

        ''' <summary>
        ''' Id acts as the new-record marker: 0 inserts and returns whatever Insert returns, and any
        ''' other value updates and returns that same Id. For example, an entity with Id 7 is
        ''' updated and 7 is returned.
        ''' </summary>
        Public Function Save(ByVal EntityObject As EntityObjects.InternalBooks.CLS_PasosFlujoDeTrabajoInfo) As Integer
            Try
                Dim ReturnValue As Integer = 0

                If EntityObject IsNot Nothing Then
                    If EntityObject.Id = 0 Then
                        ReturnValue = myBD.Insert(EntityObject)
                    Else
                        myBD.Update(EntityObject)
                        ReturnValue = EntityObject.Id
                    End If
                    Return ReturnValue
                Else
                    ' Thrown inside the Try, so the catch below wraps it; the caller sees
                    ' m_ANUnknownException formatted around the m_EntityObjectNull text, not the
                    ' bare message.
                    Throw New Exception(m_EntityObjectNull)
                End If
            Catch ex As Exception
                ' Save failures use the unknown-exception format rather than the reading one used
                ' by the GetEntityObject methods.
                Dim msg As String = String.Format(m_ANUnknownException, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns Delete's result unchanged, with no error wrapping.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return myBD.Delete(Id)
        End Function

        Public Function GetSimpleHelpTable(CicloId As Integer) As DataTable
            Return myBD.GetSimpleHelpTable(CicloId)
        End Function

        Public Function GetFilterSimpleHelpTable(CicloId As Integer) As DataTable
            Return myBD.GetFilterSimpleHelpTable(CicloId)
        End Function

        ''' <summary>
        ''' Passes the cycle and filter keys straight to the data layer's GetFilterByID, which
        ''' differs only in the casing of its name.
        ''' </summary>
        Public Function GetFilterById(CicloId As Integer, FilterId As Integer) As DataTable
            Return myBD.GetFilterByID(CicloId, FilterId)
        End Function

        Public Function GetOrdenPasoById(GrupoFirmante As CLS_GruposFirmantesInfo) As DataTable
            Return myBD.GetOrdenPasoById(GrupoFirmante)
        End Function

        ''' <summary>
        ''' Keyed by the user's initials string and the cycle id, like GetGruposUsuario below.
        ''' </summary>
        Public Function GetWorkFlowStep(ByVal Iniciales As String, ByVal CicloId As Integer) As DataTable
            Return myBD.GetWorkFlowStep(Iniciales, CicloId)
        End Function

        Public Function GetGruposUsuario(ByVal Iniciales As String, ByVal CicloId As Integer) As DataTable
            Return myBD.GetGruposUsuario(Iniciales, CicloId)
        End Function

        ''' <summary>
        ''' Delegates to the inherited GetTextForResourceBookName and adds nothing.
        ''' </summary>
        Public Function GetResourceDoctosPorFirmar() As String
            Return GetTextForResourceBookName()
        End Function

        ''' <summary>
        ''' Both permission checks take cycle and group ids and return the data layer's Boolean
        ''' unchanged.
        ''' </summary>
        Public Function GetDigitalizadorActive(ByVal IdCiclo As Integer, ByVal IdGrupo As Integer) As Boolean
            Return myBD.GetDigitalizadorActive(IdCiclo, IdGrupo)
        End Function

        Public Function GetPermisoFirmaDigit(ByVal IdCiclo As Integer, ByVal IdGrupo As Integer) As Boolean
            Return myBD.GetPermisoFirmaDigit(IdCiclo, IdGrupo)
        End Function

#Region "IInternalBook"
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return m_Version
            End Get
        End Property
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Each entry is a comma-separated record: field name, description, type code, length, base
        ''' field, section flag. The layout then advances before each field is placed, so posY and
        ''' Tab grow by 20 and 5 from 5 and 0. The first field gets Y 25 and tab 5, the second Y 45
        ''' and tab 10, and the seventh Y 145 and tab 35.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim TFstruct As CLS_Template_Fields, TFAttributes() As String, TFAtribute As String
            Dim TFList As New List(Of String)
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCaptionOficioFirmaFiltro", "iCaptionOficioFirmaFiltro", "N", "20", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCaptionPasoSigFiltro", "iCaptionPasoSigFiltro", "N", "20", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCheckRevisionFiltro", "iCheckRevisionFiltro", "L", "15", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCheckRevisionDefault", "iCheckRevisionDefault", "L", "15", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCaptionSaturacionFiltroActivo", "iCaptionSaturacionFiltroActivo", "B", "0", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCaptionSaturacionFiltroReporte", "iCaptionSaturacionFiltroReporte", "B", "0", "0", "0"))
            TFList.Add(String.Format("{0},{1},{2},{3},{4},{5}", "iCaptionSaturacionFiltroDigit", "iCaptionSaturacionFiltroDigit", "B", "0", "0", "0"))

            Dim TFColl As New CLS_Template_Field_Collection
            Dim posY As Double = 5, posStep As Double = 20, Tab As Double = 0, TabStep As Double = 5

            For Each s As String In TFList
                TFstruct = New CLS_Template_Fields
                ' Split on commas gives six parts only because no name or description here
                ' contains a comma.
                TFAttributes = s.Split(","c)
                posY += posStep : Tab += TabStep

                ' Las Proporciones se deben conservar, ya que hay obj en SPPS dependientes de estas, de lo contrario se afectaran.
                TFstruct.Coord_X = 5
                TFstruct.Coord_Y = CInt(posY)
                TFstruct.TabIndex = CInt(Tab)
                TFstruct.Hide = False
                TFstruct.isMandatory = False
                TFstruct.FieldName = TFAttributes(0)
                TFstruct.Description = TFAttributes(1)

                ' Code "L" becomes "C" like the fallback, and "B" also clears Letter. In this list
                ' the two check fields end up "C", the two caption fields "N" and the three
                ' saturation fields "B".
                TFAtribute = TFAttributes(2)
                Select Case TFAtribute
                    Case "L"
                        TFstruct.FieldType = "C"
                    Case "N"
                        TFstruct.FieldType = "N"
                    Case "B"
                        TFstruct.FieldType = "B"
                        TFstruct.Letter = String.Empty
                    Case "D"
                        TFstruct.FieldType = "D"
                    Case "M"
                        TFstruct.FieldType = "M"
                    Case "H"
                        TFstruct.FieldType = "H"
                    Case Else
                        TFstruct.FieldType = "C"
                End Select

                ' A "0" leaves the property at its default, so Length is set to 20 or 15 for the
                ' first four fields and left alone for the "B" fields. No entry sets BaseField.
                If TFAttributes(3) <> "0" Then TFstruct.Length = CInt(TFAttributes(3))
                If TFAttributes(4) <> "0" Then TFstruct.BaseField = CInt(TFAttributes(4))

                TFstruct.Width = 112
                TFstruct.Read_Only = False
                TFstruct.DefaultValue = String.Empty

                ' Every entry here has section flag "0" and so lands in section 'E'. A value other
                ' than "0" or "1" would leave SectionType and ActualizaChecka at their defaults.
                If TFAttributes(5) = "0" Then
                    TFstruct.SectionType = "E"c
                    TFstruct.ActualizaChecka = True
                ElseIf TFAttributes(5) = "1" Then
                    TFstruct.SectionType = "D"c
                    TFstruct.ActualizaChecka = True
                End If

                TFColl.Add(TFstruct)
            Next

            Return TFColl
        End Function
#End Region

#End Region

    End Class
End Namespace
