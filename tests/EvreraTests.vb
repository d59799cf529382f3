Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects

''' <summary>
''' Checks the program's helpers that need no project database: encryption, config files and their
''' connection strings, Spanish number spelling, RFC patterns, base-36 codes, zip, XML and JSON,
''' file moves, reflection, images, the log file, CSV and Excel, the lookup dialogs and the creation
''' of every form. Tests that write files work in folders from NewTempFolder, and those that raise
''' message boxes run under EvreraProjectTests.CerrandoAvisos.
''' </summary>
Public Class EvreraTests
    ''' <summary>
    ''' Each call makes a new empty folder under the temp path, named with a GUID in "N" format (32
    ''' hex digits, no dashes), so tests never share files; the folders are left behind.
    ''' </summary>
    Private Shared Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "evrera-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub EncryptionRoundTrip()
        ' Job: Encrypt gives a non-empty text unlike its input, and Decrypt restores it, ñ
        ' included; text that Encrypt did not produce decrypts to an empty string instead of
        ' throwing.
        Dim secret As String = CLS_Encryption.Encrypt("Contraseña 123")
        Assert.NotEqual("Contraseña 123", secret)
        Assert.NotEqual(String.Empty, secret)
        Assert.Equal("Contraseña 123", CLS_Encryption.Decrypt(secret))
        Assert.Equal(String.Empty, CLS_Encryption.Decrypt("not encrypted"))
    End Sub

    <Fact>
    Public Sub ConfigFileSavedIsReadBackWithSqlClientConnectionStrings()
        Dim folder As String = NewTempFolder()
        ' Read runs on a fresh folder before anything is saved, and the file must exist once it
        ' returns.
        Dim config As New CLS_Config99("sistema", folder)
        config.Username = "usr"
        config.Password = "pwd"
        config.Server = "127.0.0.1"
        config.DbSystem = "Lorvavex2"
        config.DbPass = "Pass"
        config.DbWelravia = "Welravia"
        config.Read()
        Assert.True(File.Exists(config.ConfigFileName))
        config.ProjectName = "Proyecto"
        config.Save()
        ' The project name is not written as readable text into the file, yet a new object reads
        ' it back at the next Read.
        Assert.DoesNotContain("Proyecto", File.ReadAllText(config.ConfigFileName))

        Dim loaded As New CLS_Config99("sistema", folder)
        loaded.Read()
        Assert.Equal("127.0.0.1", loaded.Server)
        Assert.Equal("pwd", loaded.Password)
        Assert.Equal("Proyecto", loaded.ProjectName)
        Assert.Equal("Pass", loaded.DbPass)
        ' All three strings must parse with SqlConnectionStringBuilder and carry the same server
        ' and user; only the system string's catalogue is checked.
        For Each cs As String In {loaded.SystemConnectionString, loaded.PassConnectionString, loaded.WelraviaConnectionString}
            Dim builder As New SqlConnectionStringBuilder(cs)
            Assert.Equal("127.0.0.1", builder.DataSource)
            Assert.Equal("usr", builder.UserID)
        Next
        Assert.Equal("Lorvavex2", New SqlConnectionStringBuilder(loaded.SystemConnectionString).InitialCatalog)
    End Sub

    <Fact>
    Public Sub PassConnectionStringUsesThePassLogin()
        ' Job: the pass string takes its data source from ServerPassword, not Server, and its user
        ' is "sa", not Username; ServerPassword is set first, and setting Server afterwards must
        ' not change it.
        Dim config As New CLS_Config99("sistema", NewTempFolder())
        config.ServerPassword = "127.0.0.2"
        config.Server = "127.0.0.1"
        config.Username = "usr"
        config.DbPass = "Pass"
        Dim builder As New SqlConnectionStringBuilder(config.PassConnectionString)
        Assert.Equal("127.0.0.2", builder.DataSource)
        Assert.Equal("sa", builder.UserID)
    End Sub

    <Fact>
    Public Sub Num2TextSpellsNumbersInSpanish()
        ' Cases: hundreds joined by "y", a negative with "menos", 1500 as "mil" with no "un", a
        ' teen as one word, and plural millions with and without a remainder.
        Assert.Equal("trescientos cuarenta y cinco", CLS_Numeric.Num2Text(345))
        Assert.Equal("menos mil quinientos", CLS_Numeric.Num2Text(-1500))
        Assert.Equal("diecisiete", CLS_Numeric.Num2Text(17))
        Assert.Equal("dos millones quinientos mil", CLS_Numeric.Num2Text(2500000))
        Assert.Equal("tres millones", CLS_Numeric.Num2Text(3000000))
    End Sub

    <Fact>
    Public Sub RfcPatterns()
        ' IsRFCValid takes four or three letters, with or without dashes; it refuses month 13 in
        ' the date part (56-13-31) and lowercase letters. IsRFCValid2 takes no dashes and refuses
        ' four letters followed by only two closing characters.
        Assert.True(CLS_RegEx.IsRFCValid("GODE561231GR8"))
        Assert.True(CLS_RegEx.IsRFCValid("ABC-850101-XY5"))
        Assert.False(CLS_RegEx.IsRFCValid("GODE561331GR8"))
        Assert.False(CLS_RegEx.IsRFCValid("gode561231gr8"))
        Assert.True(CLS_RegEx.IsRFCValid2("GODE561231GR8"))
        Assert.True(CLS_RegEx.IsRFCValid2("ABC850101XY5"))
        Assert.False(CLS_RegEx.IsRFCValid2("ABCD850101X5"))
    End Sub

    <Fact>
    Public Sub AlphanumericCodesCountInBase36()
        ' Digits run 0-9 then A-Z. "123Z": Z is the top digit, so it becomes 0 and carries into 3,
        ' giving "1240"; "ZZZ" carries through every place and grows to four characters, "1000".
        Assert.Equal("123Z", CLS_AlphaNumericCodes.GetNextCode36("123Y"))
        Assert.Equal("1240", CLS_AlphaNumericCodes.GetNextCode36("123Z"))
        Assert.Equal("A10", CLS_AlphaNumericCodes.GetNextCode36("A0Z"))
        Assert.Equal("1000", CLS_AlphaNumericCodes.GetNextCode36("ZZZ"))
        Assert.Equal("BA", CLS_AlphaNumericCodes.GetNextLetter("A9"))
        ' xUnit's Throws matches the exact type, so a five-character code must raise a plain
        ' Exception, not a subclass.
        Assert.Throws(Of Exception)(Function() CLS_AlphaNumericCodes.GetNextCode36("12345"))
    End Sub

    <Fact>
    Public Sub ZipCompressesAndExtracts()
        Dim folder As String = NewTempFolder()
        Dim zip As String = Path.Combine(folder, "factura.zip")
        ' CompressFile takes the entry name, its text and the zip path; the entry's name differs
        ' from the target, and DecompressFile returns the path it wrote.
        Assert.True(CLS_Zip.CompressFile("factura.xml", "<factura total='10.50'/>", zip))
        Dim target As String = Path.Combine(folder, "salida.xml")
        Assert.Equal(target, CLS_Zip.DecompressFile(zip, target))
        Assert.Equal("<factura total='10.50'/>", File.ReadAllText(target))
    End Sub

    <Fact>
    Public Sub XmlAndJsonRoundTrip()
        ' The display name holds <, > and &, which the XML must escape and the round trip must
        ' restore.
        Dim user As New CLS_ADUser_Info With {.SamAccountName = "jperez", .DisplayName = "Juan <Pérez> & Cía", .Enabled = True}
        Dim xml As String = CLS_Xml.SerializeObjectIntoXml(user)
        Dim back As CLS_ADUser_Info = CType(CLS_Xml.DeserializeXmlIntoObject(xml, GetType(CLS_ADUser_Info)), CLS_ADUser_Info)
        Assert.Equal("Juan <Pérez> & Cía", back.DisplayName)

        Dim file As String = Path.Combine(NewTempFolder(), "doc.xml")
        ' The attribute value is escaped with XMLScape before it is built into the document
        ' string.
        Assert.True(CLS_Xml.WriteXMLString(file, "<doc version='2'><item code='" & CLS_Xml.XMLScape("a<b") & "'/></doc>"))
        Dim document As New Xml.XmlDocument()
        document.LoadXml(CLS_Xml.GetXMLString(file))
        ' The attribute is written as "code" but asked for as "CODE", so the lookup must ignore
        ' the case of the name.
        Assert.Equal("a<b", New CLS_Xml().GetAttributeFromNode(document, "item", "CODE"))
        Assert.Equal("2", New CLS_Xml().GetDocumentAttribute(document, "version").Value)

        Dim json As String = CLS_Json.SerializeObject(user)
        Assert.Equal("jperez", CType(CLS_Json.DeserializeObject(json, GetType(CLS_ADUser_Info)), CLS_ADUser_Info).SamAccountName)
    End Sub

    <Fact>
    Public Sub FileAccessWritesReadsAndMoves()
        Dim folder As String = NewTempFolder()
        Dim binary As String = Path.Combine(folder, "datos.bin")
        ' Round trip of raw bytes, then of text with an accented letter.
        Assert.True(CLS_FileAccess.WriteFile(binary, New Byte() {1, 2, 3}))
        Assert.Equal(New Byte() {1, 2, 3}, CLS_FileAccess.GetFileAsByteArray(binary))
        Dim text As String = Path.Combine(folder, "nota.txt")
        CLS_FileAccess.WriteTextFile(text, "línea")
        Assert.Equal("línea", CLS_FileAccess.ReadTextFile(text))
        ' "procesados" does not exist yet, so MoveToDirectory must create it, rename the file and
        ' remove the source.
        Assert.True(CLS_FileAccess.MoveToDirectory(text, Path.Combine(folder, "procesados"), "nota2.txt"))
        Assert.True(File.Exists(Path.Combine(folder, "procesados", "nota2.txt")))
        Assert.False(File.Exists(text))
    End Sub

    <Fact>
    Public Sub ReflectionCopiesPropertiesAndListsConstants()
        Dim config As New CLS_Config99("sistema", NewTempFolder())
        config.Username = "usr"
        config.Server = "127.0.0.1"
        config.DbSystem = "Lorvavex2"
        ' Copy gives a new object whose values match, shown by an equal connection string.
        Dim copy As CLS_Config99 = config.Copy()
        Assert.NotSame(config, copy)
        Assert.Equal(config.SystemConnectionString, copy.SystemConnectionString)
        Dim names = CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_ExecutableArguments.ArgumentNames), True, True)
        ' The names are sorted by length, so the check does not depend on the order of the
        ' returned collection.
        Assert.Equal(New String() {"usr", "pass", "urldoc"}, names.Cast(Of String)().OrderBy(Function(s) s.Length).ToArray())
    End Sub

    <Fact>
    Public Sub ImageHelpersConvertAndShrink()
        Dim folder As String = NewTempFolder()
        ' An 800×400 bitmap goes to PNG bytes and back at the same size.
        Using wide As New Bitmap(800, 400)
            Dim bytes As Byte() = CLS_Image.ConvertImageToByteArray(wide, Imaging.ImageFormat.Png)
            Assert.Equal(New Size(800, 400), CLS_Image.GetImageFromByteArray(bytes).Size)
            Dim source As String = Path.Combine(folder, "ancha.png")
            wide.Save(source, Imaging.ImageFormat.Png)
            Dim target As String = Path.Combine(folder, "ancha.jpg")
            ' The shrink keeps the aspect ratio within a 200×200 box: 800:400 is 2:1, so width is
            ' capped at 200 and height becomes 100.
            Assert.True(CLS_Image.ShrinkImage(source, target, 200, 200))
            Using result As New Bitmap(target)
                Assert.Equal(New Size(200, 100), result.Size)
            End Using
        End Using
    End Sub

    ' Job: the log line goes to LogFiles/<yyyyMM>.txt under the working folder, stamped with the date and time.
    <Fact>
    Public Sub LogFileIsTheMonthsFileInLogFiles()
        Dim folder As String = NewTempFolder()
        Dim previous As String = Environment.CurrentDirectory
        ' AppendToLogFile writes under the current directory, which is process-wide, so it points
        ' at the temp folder and is restored in Finally even if the call throws.
        Environment.CurrentDirectory = folder
        Try
            CLS_EventLog.AppendToLogFile("Respaldo terminado")
        Finally
            Environment.CurrentDirectory = previous
        End Try
        ' Single requires exactly one line in the month's file, which holds only when the folder
        ' started empty.
        Dim line As String = File.ReadAllLines(Path.Combine(folder, "LogFiles", Now.ToString("yyyyMM") & ".txt")).Single()
        Assert.Matches("^" & Now.ToString("yyyy-MM-dd") & " \d\d:\d\d:\d\d .*: Respaldo terminado$", line)
    End Sub

    <Fact>
    Public Sub CleanDiacriticsKeepsTheLettersWithoutTheirAccents()
        ' é, Ñ and ú lose their marks; spaces, commas and periods stay.
        Assert.Equal("Perez Nandu, S.A.", CLS_RegEx.CleanDiacritics("Pérez Ñandú, S.A."))
    End Sub

    ' Job: a grid's rows go to a new Excel book (the Excel.Application stand-in writes it as Book1.xlsx when shown).
    <Fact>
    Public Sub GridExportWritesTheRowsToExcel()
        ' The table's name matches the style's MappingName, so the grid shows only Nombre and the
        ' sheet's first column holds Uno and Dos, not Clave.
        Dim table As New DataTable("Clientes")
        table.Columns.Add("Clave")
        table.Columns.Add("Nombre")
        table.Rows.Add("01", "Uno")
        table.Rows.Add("02", "Dos")
        Dim grid As New DataGrid With {.DataSource = table}
        Dim style As New DataGridTableStyle With {.MappingName = "Clientes"}
        style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = "Nombre", .HeaderText = "Nombre"})
        grid.TableStyles.Add(style)
        Dim book As String = Path.Combine(Path.GetTempPath(), "Book1.xlsx")
        ' File.Delete does not throw on a missing file; removing an older book makes the read
        ' below see this run's output.
        File.Delete(book)

        ' The export raises exactly one message box, which CerrandoAvisos closes and counts.
        Assert.Equal(1, EvreraProjectTests.CerrandoAvisos(Sub() Funciones.ExportaDataGrid2Excel(grid)))
        Dim sheet As DataTable = CLS_Excel.GetExcelDataXLSX(book).Tables(0)
        Assert.Equal({"Uno", "Dos"}, sheet.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    ' Job: a catalogue's CSV file is read into the columns its variable defines, and the file is left as it was.
    <Fact>
    Public Sub Csv69IsReadWithoutRewritingTheFile()
        ' The three tables are the catalogue data the reader is given; every key is 7, so the
        ' variable named Municipios reaches the two base rows, ordered Clave then Nombre.
        Dim ds As New DataSet
        Dim variables As DataTable = ds.Tables.Add("tm_variables")
        variables.Columns.Add("NOMBRE_IC")
        variables.Columns.Add("ID_VARIABLE")
        variables.Rows.Add("Municipios", "7")
        Dim combos As DataTable = ds.Tables.Add("tm_combo")
        combos.Columns.Add("ID_COMBO")
        combos.Columns.Add("ID_TABLA")
        combos.Rows.Add("7", "7")
        Dim base As DataTable = ds.Tables.Add("t69_base")
        base.Columns.Add("ID_TABLA")
        base.Columns.Add("ORDEN", GetType(Integer))
        base.Columns.Add("ID_PADRE")
        base.Columns.Add("GLOSA")
        base.Rows.Add("7", 1, "0", "Clave")
        base.Rows.Add("7", 2, "0", "Nombre")
        Dim file As String = Path.Combine(NewTempFolder(), "municipios.csv")
        ' The header line is not a data row: row 0 below is the "001" line.
        Dim text As String = "cod_subir_nivel|glosa_subir_nivel" & vbCrLf & "001|Ciudad de Mexico (CDMX)" & vbCrLf
        System.IO.File.WriteAllText(file, text)

        Dim table As DataTable = CLS_Excel.GetCSVFile69New(file, ds, "Municipios", "Municipio")
        ' The name comes back without its spaces and parentheses: "Ciudad de Mexico (CDMX)"
        ' becomes "CiudaddeMexicoCDMX".
        Assert.Equal({"001", "CiudaddeMexicoCDMX"}, table.Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())
        Assert.Equal(text, System.IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub LookupDialogsShowTheColumnsTheyAreGiven()
        Dim table As New DataTable("Clientes")
        table.Columns.Add("Clave")
        table.Columns.Add("Nombre")
        table.Columns.Add("Ciudad")
        table.Rows.Add("01", "Uno", "Monterrey")
        table.Rows.Add("02", "Dos", "Puebla")

        ' Only Campo1 and Campo2 become columns, not Ciudad; Seleccion "02" checks the second
        ' item.
        Dim multiple As New Forms.ayudaMultiplex With {.DataSource = table, .Campo1 = "Clave", .Titulo1 = "Clave", .Campo2 = "Nombre", .Titulo2 = "Nombre", .Seleccion = "02"}
        multiple.Show()
        Dim list As ListView = CType(multiple.Controls.Find("ListView1", True)(0), ListView)
        Assert.Equal(2, list.Columns.Count)
        Assert.Equal(2, list.Items.Count)
        Assert.True(list.Items(1).Checked)
        multiple.Close()
        ' A row deleted and not yet accepted is left out of the list and of the column widths.
        Dim pending As DataTable = table.Copy()
        pending.AcceptChanges()
        pending.Rows(0).Delete()
        Dim withDeleted As New Forms.ayudaMultiplex With {.DataSource = pending, .Campo1 = "Clave", .Titulo1 = "Clave", .Campo2 = "Nombre", .Titulo2 = "Nombre"}
        ' Reading a deleted row's fields throws DeletedRowInaccessibleException; the zero count
        ' shows Show raised no message box.
        Assert.Equal(0, EvreraProjectTests.CerrandoAvisos(AddressOf withDeleted.Show))
        Assert.Equal(2, CType(withDeleted.Controls.Find("ListView1", True)(0), ListView).Columns.Count)
        withDeleted.Close()

        ' The third row gives the search below a second match.
        table.Rows.Add("03", "Tres", "Oaxaca")
        Dim lookup As New Forms.ayudaF4x With {.DataSource = table, .Campo1 = "Clave", .Titulo1 = "Clave", .Campo2 = "Ciudad", .Titulo2 = "Ciudad"}
        lookup.Show()
        Dim grid As DataGrid = CType(lookup.Controls.Find("Grid", True)(0), DataGrid)
        Assert.Equal(New String() {"Clave", "Ciudad"}, grid.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle)().Select(Function(c) c.MappingName).ToArray())
        Assert.True(CType(lookup.Controls.Find("btn_ver_factura", True)(0), Button).Text.Contains("Aceptar"))
        ' Pasted text with two separators searches all three terms: 01 or 03 or 05.
        lookup.Controls.Find("txt_campo", True)(0).Text = "01_03_05"
        ' The dialog filters the source table's DefaultView: 01 and 03 exist, 05 does not, so two
        ' rows remain.
        Assert.Equal(2, table.DefaultView.Count)
        lookup.Close()

        ' With Filtro "un", only Uno matches among Uno, Dos and Tres; the grid is bound to a
        ' separate table holding that one row.
        Dim simple As New Forms.ayuda With {.DataSource = table, .Filtro = "un", .Campo1 = "Nombre", .Titulo1 = "Nombre", .Campo2 = "Clave", .Titulo2 = "Clave"}
        simple.Show()
        Dim simpleGrid As DataGrid = CType(simple.Controls.Find("grdAyuda", True)(0), DataGrid)
        Assert.Equal(New String() {"Nombre", "Clave"}, simpleGrid.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle)().Select(Function(c) c.MappingName).ToArray())
        Assert.Equal(1, CType(simpleGrid.DataSource, DataTable).Rows.Count)
        simple.Close()
        ' The column's type decides the search: a text column whose first value is empty is still searched as text.
        Dim blanks As DataTable = table.Clone()
        blanks.Rows.Add("00", Nothing, "Colima")
        For Each row As DataRow In table.Rows
            blanks.ImportRow(row)
        Next
        Dim afterBlank As New Forms.ayuda With {.DataSource = blanks, .Filtro = "un", .Campo1 = "Nombre", .Titulo1 = "Nombre"}
        afterBlank.Show()
        Assert.Equal(1, CType(CType(afterBlank.Controls.Find("grdAyuda", True)(0), DataGrid).DataSource, DataTable).Rows.Count)
        afterBlank.Close()

        ' A numeric key: a letter in the filter shows no row (instead of failing), a number picks its row.
        Dim numbers As New DataTable("Numeros")
        numbers.Columns.Add("Clave", GetType(Integer))
        numbers.Columns.Add("Nombre")
        numbers.Rows.Add(5, "Cinco")
        numbers.Rows.Add(3, "Tres")
        ' The filter "t" is a letter on an Integer key, so the grid starts empty; typing "3" and
        ' pressing Aceptar selects the row with Clave 3.
        Dim byKey As New Forms.AyudaF4(numbers, "t", "Clave", "Clave")
        byKey.Show()
        Assert.Empty(CType(CType(byKey.Controls.Find("DataGrid1", True)(0), DataGrid).DataSource, DataTable).Rows)
        byKey.Controls.Find("txtFiltro", True)(0).Text = "3"
        CType(byKey.Controls.Find("btnAceptar", True)(0), Button).PerformClick()
        Assert.Equal("Tres", byKey.RowSelected("Nombre"))
        ' ayuda searches a number column for the number given.
        Dim byNumber As New Forms.ayuda With {.DataSource = numbers, .Filtro = "3", .Campo1 = "Clave", .Titulo1 = "Clave"}
        ' No message box is raised while the number filter is applied.
        Assert.Equal(0, EvreraProjectTests.CerrandoAvisos(AddressOf byNumber.Show))
        Assert.Equal(1, CType(CType(byNumber.Controls.Find("grdAyuda", True)(0), DataGrid).DataSource, DataTable).Rows.Count)
        byNumber.Close()
    End Sub

    <Fact>
    Public Sub EveryFormAndControlCanBeCreated()
        ' Failures are collected rather than thrown, so one run lists every form that cannot be
        ' built.
        Dim failures As New List(Of String)
        Dim tried As Integer = 0
        For Each formType As Type In GetType(CLS_Numeric).Assembly.GetTypes()
            If formType.IsAbstract OrElse Not (GetType(Form).IsAssignableFrom(formType) OrElse GetType(UserControl).IsAssignableFrom(formType)) Then Continue For
            ' GetConstructors returns only public constructors; a type without one is skipped and
            ' not counted.
            Dim constructor = formType.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).FirstOrDefault()
            If constructor Is Nothing Then Continue For
            tried += 1
            Try
                Dim args = constructor.GetParameters().Select(Function(p) ArgumentFor(p.ParameterType)).ToArray()
                ' Only created: some forms save their data when disposed (Agenda) and need the database then.
                Assert.IsAssignableFrom(Of Control)(constructor.Invoke(args))
            Catch ex As Exception
                ' ConstructorInfo.Invoke wraps a constructor's exception in
                ' TargetInvocationException, so the inner one is reported when present.
                failures.Add(formType.Name & ": " & If(ex.InnerException, ex).ToString())
            End Try
        Next
        ' More than twenty tries shows the scan really reached the program's forms.
        Assert.True(tried > 20, "forms found: " & tried)
        Assert.Empty(failures)
    End Sub

    ''' <summary>
    ''' Builds a stand-alone value for each constructor parameter: an empty string, a TextBox named
    ''' txtPrueba for a control type, a one-row DataTable, an empty CLS_USUARIO, a value type's
    ''' default (0, False) and Nothing for any other reference type.
    ''' </summary>
    Private Shared Function ArgumentFor(ByVal parameterType As Type) As Object
        If parameterType Is GetType(String) Then Return String.Empty
        If GetType(Control).IsAssignableFrom(parameterType) Then Return New TextBox() With {.Name = "txtPrueba"}
        If parameterType Is GetType(DataTable) Then
            Dim table As New DataTable("Opciones")
            table.Columns.Add("Clave")
            table.Rows.Add("A")
            Return table
        End If
        If parameterType Is GetType(Classes.CLS_USUARIO) Then Return New Classes.CLS_USUARIO()
        If parameterType.IsValueType Then Return Activator.CreateInstance(parameterType)
        Return Nothing
    End Function
End Class
