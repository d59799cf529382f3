' Exposes a second Crystal Reports layout through the same ReportClass pattern as the yearly
' report above. The base class loads the layout from the embedded resource named by the resource
' properties. Typed read-only properties then index into its sections and parameters by position
' on every read. This layout has ten group levels instead of nine, so every index from the detail
' section onward is shifted. Its third parameter is Parameter_DEPTO rather than Parameter_NIVEL.
' Setters on the overridden properties ignore assignments.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel


''' <summary> Registro de Reporte "RPT_Sinf_AuxiliarDeCuentasAnioDepto0624": Esta clase representa uno de los reportes disponibles en el Software </summary>
Public Class RPT_Sinf_AuxiliarDeCuentasAnioDepto0624
        Inherits ReportClass
	''' <summary>
	''' The base class uses this name to locate the layout among the assembly's resources. It is
	''' read from project resources, and the empty setter means assigning another name does nothing.
	''' </summary>
	Public Overrides Property ResourceName() As String
		Get
			Return My.Resources._IFzmNLa7YmU5TVQoOKoD58
		End Get
		Set(ByVal Value As String)
		End Set
	End Property
	''' <summary>
	''' Fixed at True. The setter discards any value, so callers cannot turn it off.
	''' </summary>
	Public Overrides Property NewGenerator() As Boolean
		Get
			Return True
		End Get
		Set(ByVal Value As Boolean)
		End Set
	End Property
	''' <summary>
	''' Taken from project resources and read-only in effect, like ResourceName. The 25 section
	''' indexes and three parameter indexes below are only correct for the layout this resource
	''' names.
	''' </summary>
	Public Overrides Property FullResourceName() As String
		Get
			Return My.Resources._Bk5U4fjouffH2bjTsCj6bo
		End Get
		Set(ByVal Value As String)
		End Set
	End Property
	''' <summary>
	''' Browsable(False) hides the property from the property grid, and Hidden keeps the designer
	''' from serializing it. Every section and parameter property here repeats both attributes.
	''' Index 0 is the report header, the first entry of ReportDefinition.Sections.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' Each read repeats the lookup and returns the Section held by the loaded definition.
			' No check is made that the index exists.
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(0)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(1)
			Return s
		End Get
	End Property
	''' <summary>
	''' Headers fill indexes 2 through 11 in layout order, not in the order of the numbers in their
	''' names. GroupHeaderSection1 is at 9, GroupHeaderSection10 at 10 and GroupHeaderSection9 at
	''' 11.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(2)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(3)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(4)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection5() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(5)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection6() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(6)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection7() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(7)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection8() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(8)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(9)
			Return s
		End Get
	End Property
	''' <summary>
	''' This header has no counterpart in the yearly report. Because it is inserted at index 10, the
	''' header named 9 moves from 10 to 11, and everything after it moves up by two positions
	''' overall compared with that report.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection10() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(10)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection9() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(11)
			Return s
		End Get
	End Property
	''' <summary>
	''' Index 12 here versus 11 in the yearly report. Code that reaches the detail section by number
	''' instead of through this property would pick the wrong section if it assumed the other
	''' layout.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(12)
			Return s
		End Get
	End Property
	''' <summary>
	''' Footers run 13 through 22 in reverse header order. A header at index i has its same-numbered
	''' footer at 24 minus i. Header 9 is 11 and footer 9 is 13; header 10 is 10 and footer 10 is
	''' 14; header 1 is 9 and footer 1 is 15.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection9() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(13)
			Return s
		End Get
	End Property
	''' <summary>
	''' Footer 10 pairs with header 10 at index 10, since 10 plus 14 equals 24.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection10() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(14)
			Return s
		End Get
	End Property
	''' <summary>
	''' Footer 1 pairs with header 1 at index 9, since 9 plus 15 equals 24.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(15)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection8() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(16)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection7() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(17)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection6() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(18)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection5() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(19)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(20)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(21)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(22)
			Return s
		End Get
	End Property
	''' <summary>
	''' The report footer precedes the page footer in the collection, at 23. The page footer is the
	''' last entry at 24, so this layout has 25 sections as indexed here.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(23)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(24)
			Return s
		End Get
	End Property
	''' <summary>
	''' Parameter positions 0 and 1 match the yearly report. Code passing the first two values can
	''' treat both classes alike, but only by position, because nothing here checks parameter names.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_ANIO() As CrystalDecisions.Shared.IParameterField
		Get
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(0)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_CUENTA() As CrystalDecisions.Shared.IParameterField
		Get
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(1)
			Return s
		End Get
	End Property
	''' <summary>
	''' Position 2 holds this report's third parameter. The yearly report exposes a different
	''' parameter at the same index, so the two classes are not interchangeable for that slot.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_DEPTO() As CrystalDecisions.Shared.IParameterField
		Get
			' Returns whatever object the collection holds at position 2. If the layout's
			' parameter order changed, this name would silently refer to another parameter.
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(2)
			Return s
		End Get
	End Property
End Class
