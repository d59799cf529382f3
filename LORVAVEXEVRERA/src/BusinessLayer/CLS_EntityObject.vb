' Maps objects to and from single DataRows by reflection, and uses the nested EntityXml to keep
' one object as a one-row table in an XML file. FieldMapping turns property names into column
' names, and a property without a mapping uses its own name. Color values are stored as ARGB
' integers and TimeSpan values as strings, so reading and writing must convert the same way. Save
' goes through New_, Save_, GetEntityRow and then WriteXml. Load goes through New_ and ReadXml and
' then FillEntityObject on the first row, or writes a new file when there is nothing to read.
' Every failure is rethrown as a plain Exception that keeps only the inner message.
Imports System.IO
Imports System.Reflection

Namespace BusinessLayer
    Public Class CLS_EntityObject

        ''' <summary>
        ''' Keys are property names and values are column names. Lookup uses the Hashtable's default
        ''' comparer, so it is case-sensitive.
        ''' </summary>
        Property FieldMapping As Hashtable

        ''' <summary>
        ''' Walks every public property and sets only those whose column exists in the row.
        ''' Properties without a column, or a Nothing row, leave the object as it was.
        ''' </summary>
        Public Sub FillEntityObject(ByRef EntityObject As Object, Row As DataRow)
            Try
                Dim PropertyList As PropertyInfo() = EntityObject.GetType.GetProperties
                Dim Property_ As PropertyInfo
                Dim PropertyFieldName As String
                For Each Property_ In PropertyList
                    PropertyFieldName = FindFieldMapped(Property_.Name)
                    If (PropertyFieldName Is Nothing) Then PropertyFieldName = Property_.Name
                    Dim Value As Object
                    Dim TypeToChange As Type
                    If Row IsNot Nothing AndAlso Row.Table.Columns.Contains(PropertyFieldName) Then
                        TypeToChange = Property_.PropertyType
                        ' The column holds Color as Integer and TimeSpan as String, matching what
                        ' GetEntityRow writes, so conversion first targets that stored type.
                        Select Case Property_.PropertyType
                            Case GetType(System.Drawing.Color) : TypeToChange = GetType(Integer)
                            Case GetType(TimeSpan) : TypeToChange = GetType(String)
                        End Select
                        Value = Row.Item(PropertyFieldName)
                        ' String targets replace DBNull with an empty string. Any other type
                        ' replaces DBNull with Nothing before CTypeDynamic.
                        If DBNull.Value.Equals(Value) Then
                            Select Case TypeToChange
                                Case GetType(String) : Value = String.Empty
                                Case Else : Value = Nothing
                            End Select
                        End If
                        Value = CTypeDynamic(Value, TypeToChange)
                        Select Case Property_.PropertyType
                            ' After conversion, a String property that is still Nothing or empty
                            ' becomes an empty string, and a Boolean property becomes False.
                            Case GetType(String) : If (Value Is Nothing OrElse DBNull.Value.Equals(Value) OrElse String.IsNullOrEmpty(Value)) Then Value = String.Empty
                            Case GetType(Boolean) : If (Value Is Nothing OrElse DBNull.Value.Equals(Value) OrElse String.IsNullOrEmpty(Value)) Then Value = False
                            ' Rebuilds the colour from its ARGB integer; for example, -1 gives
                            ' opaque white.
                            Case GetType(Color) : Value = Color.FromArgb(Value)
                            ' Parses the stored text back; for example, "01:30:00" gives one hour
                            ' thirty minutes.
                            Case GetType(TimeSpan) : Value = TimeSpan.Parse(Value.ToString)
                        End Select
                        Property_.SetValue(EntityObject, Value)
                    End If
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo llenar el Objeto EntityObject desde el DataRow. Detalles: + {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new DataTable with one column per public property and returns a row that is not
        ''' yet added to it; Save_ adds it. If two properties map to the same column, the column is
        ''' created once and the later property's value wins.
        ''' </summary>
        Public Function GetEntityRow(EntityObject As Object) As DataRow
            Try
                Dim Row As DataRow
                Dim Table As DataTable
                Table = New DataTable
                Row = Table.NewRow
                Dim PropertyList As PropertyInfo() = EntityObject.GetType.GetProperties
                Dim Property_ As PropertyInfo
                Dim PropertyFieldName As String
                Dim Value As Object
                Dim TypeToChange As Type
                For Each Property_ In PropertyList
                    PropertyFieldName = FindFieldMapped(Property_.Name)
                    If (PropertyFieldName Is Nothing) Then PropertyFieldName = Property_.Name
                    TypeToChange = Property_.PropertyType
                    Select Case Property_.PropertyType
                        Case GetType(System.Drawing.Color) : TypeToChange = GetType(Integer)
                        Case GetType(TimeSpan) : TypeToChange = GetType(String)
                    End Select
                    ' Column types come from the property, with Color stored as Integer and
                    ' TimeSpan as String, so FillEntityObject can convert back.
                    If Not Row.Table.Columns.Contains(PropertyFieldName) Then Row.Table.Columns.Add(PropertyFieldName, TypeToChange)
                    Value = Property_.GetValue(EntityObject)

                    Select Case Property_.PropertyType
                        ' A Nothing string is stored as an empty string, so string columns get no
                        ' DBNull from here.
                        Case GetType(String) : If (Value Is Nothing OrElse DBNull.Value.Equals(Value) OrElse String.IsNullOrEmpty(Value)) Then Value = String.Empty
                        ' Color is stored as ToArgb, and TimeSpan as ToString (one hour thirty
                        ' becomes "01:30:00"), which are the forms FillEntityObject parses back.
                        Case GetType(Color) : Value = Value.ToArgb
                        Case GetType(TimeSpan) : Value = Value.ToString
                    End Select
                    Row.Item(PropertyFieldName) = Value
                Next
                Return Row
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo obtener el DataRow desde el Objeto EntityObject. Detalles: + {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns the mapped column name only when FieldMapping holds the key and its value is not
        ''' blank. Otherwise it returns Nothing, and both callers fall back to the property name.
        ''' </summary>
        Public Function FindFieldMapped(FieldName As String) As String

            Try

                If (Me.FieldMapping IsNot Nothing AndAlso FieldName IsNot Nothing AndAlso Not String.IsNullOrEmpty(FieldName.Trim)) AndAlso Me.FieldMapping.ContainsKey(FieldName) Then
                    Dim PropertyFieldName As String
                    PropertyFieldName = Me.FieldMapping.Item(FieldName)
                    If (PropertyFieldName IsNot Nothing AndAlso Not String.IsNullOrEmpty(PropertyFieldName.Trim)) Then Return PropertyFieldName
                End If
                Return Nothing

            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo buscar el nombre mapeado del campo en el EntityObject. Detalles: + {0}", ex.Message))
            End Try
        End Function

        Class EntityXml

            ''' <summary>
            ''' FieldMapping below forwards to this instance, so one mapping governs both loading
            ''' and saving.
            ''' </summary>
            Private EntityObject As New CLS_EntityObject

            ''' <summary>
            ''' With no arguments, New_ falls back to the current directory and "Default.xml".
            ''' </summary>
            Sub New()
                Me.New_()
            End Sub

            Sub New(FileName As String, FilePath As String, DataSetName As String, TableName As String)
                Me.FileName = FileName
                Me.FilePath = FilePath
                Me.TableName = TableName
                Me.DataSetName = DataSetName
                ' Run here to resolve FullFileName and create the folder; its file-exists result
                ' is not used.
                Me.New_()
            End Sub

            ''' <summary>
            ''' These ReadOnly auto-properties are still filled in later through their generated
            ''' backing fields, such as _DataSetName and _TableName.
            ''' </summary>
            Public ReadOnly Property FilePath As String

            Public ReadOnly Property FileName As String

            Public ReadOnly Property TableName As String

            Public ReadOnly Property DataSetName As String

            Public ReadOnly Property FullFileName As String

            Public ReadOnly Property EntityDataSet As DataSet

            Property FieldMapping As Hashtable
                Get
                    Return Me.EntityObject.FieldMapping
                End Get
                Set(value As Hashtable)
                    Me.EntityObject.FieldMapping = value
                End Set
            End Property

            ''' <summary>
            ''' EntityObject is filled in place from the file. When the file is missing, or lacks a
            ''' matching table with rows, the current values are written out instead.
            ''' </summary>
            Sub Load(ByRef EntityObject As Object)
                ' A blank DataSetName takes FileName as it stands; for example, "Config.xml" names
                ' the DataSet "Config.xml".
                If (Me.DataSetName Is Nothing OrElse String.IsNullOrEmpty(Me.DataSetName.Trim)) Then Me._DataSetName = Me.FileName
                Dim EntityDataSet As DataSet = New DataSet(Me.DataSetName)
                Try
                    ' No file yet: the object's current values become the file's first content,
                    ' and reading is skipped, so the object is unchanged.
                    If Not Me.New_() Then
                        Me.Save_(EntityObject, EntityDataSet)
                        Exit Try
                    End If
                    EntityDataSet.ReadXml(Me.FullFileName)
                    ' The default table name is the object's type name, the same default Save_
                    ' uses, so a save and a later load agree.
                    If (Me.TableName Is Nothing OrElse String.IsNullOrEmpty(Me.TableName)) Then Me._TableName = EntityObject.GetType().Name
                    If EntityDataSet IsNot Nothing Then
                        ' Only the first row is read; any other rows are ignored.
                        If (EntityDataSet.Tables.Count > 0 AndAlso EntityDataSet.Tables.Contains(Me.TableName) AndAlso EntityDataSet.Tables.Item(Me.TableName).Rows.Count > 0) Then
                            Me.EntityObject.FillEntityObject(EntityObject, EntityDataSet.Tables.Item(Me.TableName).Rows(0))
                        Else
                            Me.Save_(EntityObject, EntityDataSet)
                        End If
                    Else
                        Throw New Exception("El DataSet no se pudo poblar")
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("No se pudo cargar el Objeto EntityXml. Detalles: + {0}", ex.Message))
                Finally
                    If Me.EntityDataSet IsNot Nothing Then Me.EntityDataSet.Dispose()
                    ' Keeps the DataSet built in this call in EntityDataSet, in place of the one
                    ' kept before.
                    Me._EntityDataSet = EntityDataSet
                    EntityDataSet.Dispose()
                End Try
            End Sub

            ''' <summary>
            ''' Always rewrites the whole file with a single row taken from the object's current
            ''' values.
            ''' </summary>
            Sub Save(EntityObject As Object)
                If (Me.DataSetName Is Nothing OrElse String.IsNullOrEmpty(Me.DataSetName.Trim)) Then Me._DataSetName = Me.FileName
                Dim EntityDataSet As DataSet = New DataSet(Me.DataSetName)
                Try
                    Me.New_()
                    Me.Save_(EntityObject, EntityDataSet)
                Catch ex As Exception
                    Throw New Exception(String.Format("No se pudo Guardar el Objeto EntityXml. Detalles: + {0}", ex.Message))
                Finally
                    If Me.EntityDataSet IsNot Nothing Then Me.EntityDataSet.Dispose()
                    Me._EntityDataSet = EntityDataSet
                    EntityDataSet.Dispose()
                End Try
            End Sub

            Private Sub Save_(EntityObject As Object, ByRef EntityDataSet As DataSet)

                Try

                    If (Me.TableName Is Nothing OrElse String.IsNullOrEmpty(Me.TableName)) Then Me._TableName = EntityObject.GetType.Name
                    Dim Row As DataRow
                    Row = Me.EntityObject.GetEntityRow(EntityObject)
                    Row.Table.TableName = Me.TableName
                    Row.Table.Rows.Add(Row)
                    EntityDataSet.Tables.Add(Row.Table)
                    ' Makes sure the file exists before WriteXml, which then replaces its
                    ' contents.
                    If Not IO.File.Exists(Me.FullFileName) Then IO.File.Create(Me.FullFileName).Close()
                    EntityDataSet.WriteXml(Me.FullFileName)

                Catch ex As Exception
                    Throw New Exception(String.Format("No se pudo Guardar el Objeto EntityXml. Detalles: + {0}", ex.Message))
                End Try
            End Sub

            ''' <summary>
            ''' Resolves defaults and FullFileName, creates the folder if needed, and reports
            ''' whether the file already exists. The extension is always forced to .xml: FilePath
            ''' "Data" with FileName "settings.cfg" gives "Data\settings.xml".
            ''' </summary>
            Private Function New_() As Boolean

                Try

                    If (Me.FilePath Is Nothing OrElse String.IsNullOrEmpty(Me.FilePath)) Then Me._FilePath = Environment.CurrentDirectory
                    If (Me.FileName Is Nothing OrElse String.IsNullOrEmpty(Me.FileName)) Then Me._FileName = "Default.xml"
                    Me._FullFileName = IO.Path.Combine(Me.FilePath, String.Format("{0}.xml", IO.Path.GetFileNameWithoutExtension(Me.FileName)))
                    If Not IO.Directory.Exists(Me.FilePath) Then IO.Directory.CreateDirectory(Me.FilePath)
                    Return IO.File.Exists(Me.FullFileName)

                Catch ex As Exception
                    Throw New Exception(String.Format("No se pudo crear el EntityXml. Detalles: + {0}", ex.Message))
                End Try
            End Function

        End Class

    End Class

End Namespace
