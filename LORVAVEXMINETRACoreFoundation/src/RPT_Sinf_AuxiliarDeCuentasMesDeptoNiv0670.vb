' Wraps an embedded Crystal Reports definition in a strongly typed report class. The overridden
' resource properties tell the inherited ReportClass which embedded .rpt to use, and the read-only
' properties return that report's sections and parameter fields by fixed position. Nothing is
' cached: each getter indexes straight into ReportDefinition.Sections or
' DataDefinition.ParameterFields of the current report, so a report definition must already be in
' place before any of them is read. Every position depends on the layout stored in the .rpt file,
' so reordering sections or parameters there means renumbering the matching getters here.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' Summary description for RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0670.
''' </summary>
Public Class RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0670
	Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
''' <summary>
''' Short file name of the report resource. The setter discards its value, so an assignment leaves
''' this name unchanged without any error.
''' </summary>
Public Overrides Property ResourceName() As String
    Get
		Return "RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0670.rpt"
	End Get
	Set(ByVal value As String)
		' Do nothing
	End Set
End Property

''' <summary>
''' Returns True on every read and ignores writes. It is a flag the base ReportClass reads together
''' with FullResourceName when it locates the embedded report.
''' </summary>
Public Overrides Property NewGenerator() As Boolean
	Get
		Return True
	End Get
	Set(ByVal value as Boolean)
		' Do nothing
	End Set
End Property

Public Overrides Property FullResourceName() As String
    Get
		' Qualified resource name, made of a namespace prefix and the file name. It must match the
		' name under which the .rpt is embedded, or the report cannot be found. Its prefix differs
		' from the one in RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0675.
		Return "FinancieroConsolidadoCorporativo.RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0670.rpt"
	End Get
	Set(ByVal value As String)
		' Do nothing
	End Set
End Property
''' <summary>
''' Each accessor carries these two attributes. They keep it out of the property grid and out of
''' designer-generated code, so the designer never tries to persist a live Section object.
''' </summary>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' Sections are addressed by position in the report definition, starting with the report
		' header at 0 and the page header at 1.
		Return Me.ReportDefinition.Sections(0)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(1)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' The group header properties are named 2 through 8, then 1, then 9, yet they map to the
		' consecutive indexes 2 to 10. The index, not the number in the name, decides which band
		' is returned.
		Return Me.ReportDefinition.Sections(2)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(3)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(4)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection5() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(5)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection6() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(6)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection7() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(7)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection8() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(8)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' GroupHeaderSection1 sits at index 9, between GroupHeaderSection8 and
		' GroupHeaderSection9. Assuming the number in the name gives the position would point at a
		' different band.
		Return Me.ReportDefinition.Sections(9)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection9() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(10)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' The detail band is index 11, the middle of the 23 sections (0 to 22). The nine group
		' headers occupy 2 to 10 before it, and the nine group footers occupy 12 to 20 after it.
		Return Me.ReportDefinition.Sections(11)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupFooterSection9() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' Footers mirror their headers around the detail band, so a footer's index is 22 minus its
		' header's index. For example, GroupHeaderSection9 is at 10 and this footer is at 12;
		' GroupHeaderSection2 is at 2 and GroupFooterSection2 is at 20.
		Return Me.ReportDefinition.Sections(12)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(13)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection8() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(14)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupFooterSection7() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(15)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection6() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(16)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupFooterSection5() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(17)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(18)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(19)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(20)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' The report footer at 21 and the page footer at 22 end the list, in the order stored in
		' the definition.
		Return Me.ReportDefinition.Sections(21)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(22)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property Parameter_MES() As CrystalDecisions.Shared.IParameterField
    Get
		' Parameters are positional as well: MES at 0, ANIO at 1, CUENTA at 2, DEPTO at 3 and
		' NIVEL at 4. A value given through the returned field goes to whatever parameter holds
		' that position, so a reordered .rpt would feed it to the wrong parameter with no error
		' raised here.
		Return Me.DataDefinition.ParameterFields(0)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property Parameter_ANIO() As CrystalDecisions.Shared.IParameterField
    Get
		Return Me.DataDefinition.ParameterFields(1)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property Parameter_CUENTA() As CrystalDecisions.Shared.IParameterField
    Get
		Return Me.DataDefinition.ParameterFields(2)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property Parameter_DEPTO() As CrystalDecisions.Shared.IParameterField
    Get
		Return Me.DataDefinition.ParameterFields(3)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property Parameter_NIVEL() As CrystalDecisions.Shared.IParameterField
    Get
		' NIVEL is the fifth and last parameter. The existing indexes stay valid only if any new
		' parameter is appended after it at position 5 or later.
		Return Me.DataDefinition.ParameterFields(4)
	End Get
End Property


End Class
