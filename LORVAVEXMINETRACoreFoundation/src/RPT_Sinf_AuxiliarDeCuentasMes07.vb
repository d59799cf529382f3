' Exposes a Crystal Reports layout as a typed class, with the ReportClass base doing the loading
' and rendering while this class supplies resource names and named shortcuts into the report
' definition. Both resource names are looked up in Global.StringTable by numeric key, and their
' setters discard whatever is assigned, so the names cannot be changed from outside. Each section
' property returns ReportDefinition.Sections at a fixed position from 0 through 22, and each
' parameter property returns DataDefinition.ParameterFields at a fixed position from 0 through 3.
' Every lookup is positional, so these indexes must follow the order of sections and parameters
' inside the layout; reordering the layout without updating them makes the properties hand back
' the wrong objects.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

''' <summary>
''' Differs from the department variant by having a second page header, two detail sections and a
''' NIVEL parameter in the fourth parameter slot.
''' </summary>
Public Class RPT_Sinf_AuxiliarDeCuentasMes07
Inherits ReportClass

''' <summary>
''' The name is read from the string table on every get, so whatever the entry under this key holds
''' decides the resource; the empty setter silently drops assignments from callers or designers.
''' </summary>
Public Overrides Property ResourceName() As String
Get
Return Global.StringTable.Read(1344413800)
End Get
Set(ByVal value As String)
'Do nothing
End Set
End Property

''' <summary>
''' Fixed at True for every instance, and writes are ignored, so the base class always sees the same
''' flag.
''' </summary>
Public Overrides Property NewGenerator() As Boolean
Get
Return True
End Get
Set(ByVal value As Boolean)
'Do nothing
End Set
End Property

''' <summary>
''' Follows the same pattern as ResourceName but uses its own key; the two entries are separate, so
''' editing one does not change the other.
''' </summary>
Public Overrides Property FullResourceName() As String
Get
Return Global.StringTable.Read(1344413766)
End Get
Set(ByVal value As String)
'Do nothing
End Set
End Property

''' <summary>
''' Browsable(False) hides the property from the property grid, and the Hidden setting stops the
''' designer from writing it into generated code; every section and parameter property below repeats
''' both attributes.
''' </summary>
<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property ReportHeaderSection1() As Section
Get
' Nothing here checks the collection's count, so each index depends entirely on the layout's
' section order.
Return Me.ReportDefinition.Sections(0)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property PageHeaderSection1() As Section
Get
Return Me.ReportDefinition.Sections(1)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property PageHeaderSection2() As Section
Get
' A second page header sits at position 2, which pushes every group header one slot later than it
' would otherwise be.
Return Me.ReportDefinition.Sections(2)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection2() As Section
Get
Return Me.ReportDefinition.Sections(3)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection3() As Section
Get
Return Me.ReportDefinition.Sections(4)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection4() As Section
Get
Return Me.ReportDefinition.Sections(5)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection5() As Section
Get
Return Me.ReportDefinition.Sections(6)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection6() As Section
Get
Return Me.ReportDefinition.Sections(7)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection7() As Section
Get
Return Me.ReportDefinition.Sections(8)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection8() As Section
Get
Return Me.ReportDefinition.Sections(9)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection1() As Section
Get
' Group header 1 comes last among the headers, at position 10 after headers 2 through 8, so the
' number in a property name does not match its position.
Return Me.ReportDefinition.Sections(10)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property DetailSection1() As Section
Get
' The two detail sections sit at positions 11 and 12, between the last group header and the first
' group footer.
Return Me.ReportDefinition.Sections(11)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property DetailSection2() As Section
Get
Return Me.ReportDefinition.Sections(12)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection1() As Section
Get
' Footers run 1, then 8 down to 2, at positions 13 through 20, which is the reverse of the header
' order 2 through 8 then 1, so each group closes in the opposite order to how it opened.
Return Me.ReportDefinition.Sections(13)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection8() As Section
Get
Return Me.ReportDefinition.Sections(14)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection7() As Section
Get
Return Me.ReportDefinition.Sections(15)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection6() As Section
Get
Return Me.ReportDefinition.Sections(16)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection5() As Section
Get
Return Me.ReportDefinition.Sections(17)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection4() As Section
Get
Return Me.ReportDefinition.Sections(18)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection3() As Section
Get
Return Me.ReportDefinition.Sections(19)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection2() As Section
Get
Return Me.ReportDefinition.Sections(20)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property ReportFooterSection1() As Section
Get
' The report footer at 21 comes before the page footer at 22, the last section.
Return Me.ReportDefinition.Sections(21)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property PageFooterSection1() As Section
Get
Return Me.ReportDefinition.Sections(22)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property Parameter_MES() As IParameterField
Get
' Parameters also resolve by position, with MES at 0, ANIO at 1 and CUENTA at 2; each property
' returns the IParameterField itself rather than a value.
Return Me.DataDefinition.ParameterFields(0)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property Parameter_ANIO() As IParameterField
Get
Return Me.DataDefinition.ParameterFields(1)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property Parameter_CUENTA() As IParameterField
Get
Return Me.DataDefinition.ParameterFields(2)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property Parameter_NIVEL() As IParameterField
Get
' Position 3 holds NIVEL in this report, whereas the department variant places DEPTO in the same
' slot.
Return Me.DataDefinition.ParameterFields(3)
End Get
End Property

End Class
