' Wraps a Crystal Reports layout in a typed class, where the ReportClass base loads and renders
' the report and this class names the resource and offers shortcuts to its parts. Both resource
' names come from Global.StringTable by numeric key, and their setters ignore assigned values.
' Section properties map fixed positions 0 through 22 of ReportDefinition.Sections, and parameter
' properties map positions 0 through 3 of DataDefinition.ParameterFields. Because nothing is
' looked up by name, changing the order of sections or parameters in the layout requires changing
' these indexes to match.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Public Class RPT_Sinf_AuxiliarDeCuentasMesDepto0665
Inherits ReportClass

''' <summary>
''' Read from the string table on each get under its own key; the empty setter means assignments
''' have no effect.
''' </summary>
Public Overrides Property ResourceName() As String
Get
Return Global.StringTable.Read(1344413720)
End Get
Set(ByVal value As String)
'Do nothing
End Set
End Property

''' <summary>
''' Always True, and writes are discarded, so the flag cannot vary between instances.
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
''' Uses a different key from ResourceName, so the two names come from independent table entries.
''' </summary>
Public Overrides Property FullResourceName() As String
Get
Return Global.StringTable.Read(1344414158)
End Get
Set(ByVal value As String)
'Do nothing
End Set
End Property

''' <summary>
''' The attributes keep the property out of the property grid and out of designer-generated code,
''' and the same pair is repeated on every property below.
''' </summary>
<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property ReportHeaderSection1() As Section
Get
' The index is not checked against the collection's count; it relies on the layout's section
' order.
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
Public ReadOnly Property GroupHeaderSection2() As Section
Get
' There is no second page header here, so group header 2 follows the page header directly at
' position 2, one slot earlier than in the monthly variant.
Return Me.ReportDefinition.Sections(2)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection3() As Section
Get
Return Me.ReportDefinition.Sections(3)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection4() As Section
Get
Return Me.ReportDefinition.Sections(4)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection5() As Section
Get
Return Me.ReportDefinition.Sections(5)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection6() As Section
Get
Return Me.ReportDefinition.Sections(6)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection7() As Section
Get
Return Me.ReportDefinition.Sections(7)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection8() As Section
Get
Return Me.ReportDefinition.Sections(8)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection1() As Section
Get
' Group header 1 sits at position 9 after headers 2 through 8, and group header 9 follows it at
' 10, so the numbers in the names do not follow positions.
Return Me.ReportDefinition.Sections(9)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupHeaderSection9() As Section
Get
Return Me.ReportDefinition.Sections(10)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property DetailSection1() As Section
Get
' The single detail section at 11 lies directly between group header 9 and group footer 9, so
' group 9 is the innermost grouping around each detail line.
Return Me.ReportDefinition.Sections(11)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection9() As Section
Get
Return Me.ReportDefinition.Sections(12)
End Get
End Property

<Browsable(False),  _
 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
Public ReadOnly Property GroupFooterSection1() As Section
Get
' Footer 1 is at 13, and footers 8 down to 2 occupy 14 through 20, reversing the header order so
' each group closes opposite to how it opened.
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
' The report footer at 21 precedes the page footer at 22, which is the final section.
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
' Parameters resolve by position as well, with MES at 0, ANIO at 1 and CUENTA at 2, and each
' property returns the IParameterField object rather than its value.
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
Public ReadOnly Property Parameter_DEPTO() As IParameterField
Get
' DEPTO occupies position 3 here, the slot that the monthly variant uses for NIVEL, so code shared
' between the two reports cannot assume the same meaning for index 3.
Return Me.DataDefinition.ParameterFields(3)
End Get
End Property

End Class
