' Exposes an embedded Crystal Reports definition through a typed class derived from ReportClass.
' Its resource overrides name the .rpt that the base class uses, and its read-only properties
' fetch sections and parameter fields of that report by fixed index on every call, with no stored
' state of their own. The section and parameter layout matches
' RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0670 index for index; only the qualified resource name
' differs. Any change to the order of sections or parameters inside the .rpt must be followed by
' matching changes to the indexes below.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' Summary description for RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0675.
''' </summary>
Public Class RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0675
	Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
''' <summary>
''' Bare file name of the embedded report. Writes are accepted but dropped, so the getter always
''' yields this fixed string.
''' </summary>
Public Overrides Property ResourceName() As String
    Get
		Return "RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0675.rpt"
	End Get
	Set(ByVal value As String)
		' Do nothing
	End Set
End Property

''' <summary>
''' A constant True that the base ReportClass consults alongside FullResourceName when it looks up
''' the report. Assigning a different value has no effect.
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
		' Must equal the manifest resource name of the embedded .rpt, namespace prefix included,
		' for the report to be located. This prefix is shorter than the one used by the 0670
		' class.
		Return "FinancieroConsolidado.RPT_Sinf_AuxiliarDeCuentasMesDeptoNiv0675.rpt"
	End Get
	Set(ByVal value As String)
		' Do nothing
	End Set
End Property
''' <summary>
''' Hidden from the property browser and excluded from designer serialization, like every accessor
''' in this class, so the designer does not write Section objects into generated code.
''' </summary>
<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' Index 0 is the report header and index 1 the page header. Every section getter reads the
		' live Sections collection instead of a cached reference.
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
		' The group header getters follow their names 2 to 8 and then 1 and 9, while the indexes
		' run 2 to 10 without gaps. Callers must rely on the property, not on the numeral in its
		' name.
		Return Me.ReportDefinition.Sections(2)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(3)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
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

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection6() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(6)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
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

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' GroupHeaderSection1 maps to index 9, just before GroupHeaderSection9 at 10. This is the
		' placement stored in the report, not the numeric order of the names.
		Return Me.ReportDefinition.Sections(9)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupHeaderSection9() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(10)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' Index 11 holds the detail band, with nine group headers above it at 2 to 10 and nine
		' group footers below it at 12 to 20.
		Return Me.ReportDefinition.Sections(11)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection9() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' A footer's index equals 22 minus the index of its header. GroupHeaderSection9 at 10
		' pairs with this footer at 12, and GroupHeaderSection1 at 9 pairs with
		' GroupFooterSection1 at 13.
		Return Me.ReportDefinition.Sections(12)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(13)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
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

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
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
		' GroupFooterSection2 at 20 closes the group footers, mirroring GroupHeaderSection2 at 2.
		Return Me.ReportDefinition.Sections(20)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		Return Me.ReportDefinition.Sections(21)
	End Get
End Property

<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
    Get
		' The page footer is the final section, at 22, after the report footer at 21.
		Return Me.ReportDefinition.Sections(22)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property Parameter_MES() As CrystalDecisions.Shared.IParameterField
    Get
		' Parameter getters index DataDefinition.ParameterFields in the order MES, ANIO, CUENTA,
		' DEPTO, NIVEL, at positions 0 to 4. A value set on a returned field lands on whichever
		' parameter occupies that slot in the .rpt.
		Return Me.DataDefinition.ParameterFields(0)
	End Get
End Property

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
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

<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
Public ReadOnly Property Parameter_NIVEL() As CrystalDecisions.Shared.IParameterField
    Get
		' NIVEL holds the last slot, 4. A parameter added to the report keeps these five indexes
		' correct only if it is appended at 5 or beyond.
		Return Me.DataDefinition.ParameterFields(4)
	End Get
End Property


End Class
