' Exposes one Crystal Reports layout to the program as a ReportClass subclass. The base class
' loads the layout from the embedded resource that the two resource-name properties return. The
' remaining read-only properties are typed shortcuts into that loaded definition, and each one
' looks its section or parameter up by position every time it is read. Nothing here caches a value
' or changes state. The setters on the overridden properties discard whatever is assigned, so the
' resource names and generator flag cannot be changed from outside.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel


''' <summary> Registro de Reporte "RPT_Sinf_AuxiliarDeCuentasAnio07": Esta clase representa uno de los reportes disponibles en el Software </summary>
Public Class RPT_Sinf_AuxiliarDeCuentasAnio07
        Inherits ReportClass
	''' <summary>
	''' The base class reads this name to find the report layout among the assembly's resources. The
	''' value comes from the project resources rather than a literal. Because the setter is empty,
	''' assigning a different name has no effect, so this property cannot point the report at
	''' another layout.
	''' </summary>
	Public Overrides Property ResourceName() As String
		Get
			Return My.Resources._Bg59msVwqpHhIRufawNvdb
		End Get
		Set(ByVal Value As String)
		End Set
	End Property
	''' <summary>
	''' Always returns True. The empty setter ignores assignments, so the base class sees True
	''' whatever a caller writes.
	''' </summary>
	Public Overrides Property NewGenerator() As Boolean
		Get
			Return True
		End Get
		Set(ByVal Value As Boolean)
		End Set
	End Property
	''' <summary>
	''' Resolved from project resources like ResourceName, and writes are discarded the same way.
	''' The section and parameter indexes below assume the layout named here. If that resource were
	''' replaced by a layout with another section or parameter order, those properties would return
	''' other objects under the same names.
	''' </summary>
	Public Overrides Property FullResourceName() As String
		Get
			Return My.Resources._Bjmq4XVmogqlWniEkixGep
		End Get
		Set(ByVal Value As String)
		End Set
	End Property
	''' <summary>
	''' Browsable(False) keeps this out of the designer's property grid, and Hidden stops the
	''' designer from serializing it. Every section and parameter property in this class repeats
	''' both attributes. Index 0 is the first entry of ReportDefinition.Sections, the report header
	''' in Crystal's layout order.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' The lookup runs on every read and returns the Section held by the loaded definition,
			' so changes made through it act on this report instance. Nothing here checks that the
			' index exists.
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
	''' Group headers occupy indexes 2 through 10. They are ordered by position in the layout, not
	''' by the number in their names. So GroupHeaderSection2 is index 2, while GroupHeaderSection1
	''' appears later, at 9.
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
	''' <summary>
	''' Index 9 despite the name. Because the lookup is positional, renaming a property never moves
	''' a section. Inserting a group into the layout, however, shifts every later index, including
	''' the detail section, all footers and both closing sections.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(9)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupHeaderSection9() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(10)
			Return s
		End Get
	End Property
	''' <summary>
	''' The detail section sits at index 11, between the last group header and the first group
	''' footer, which makes it the centre of the mirror used by the footers.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(11)
			Return s
		End Get
	End Property
	''' <summary>
	''' Footers run from 12 through 20 in the reverse order of the headers. A header at index i
	''' therefore has its same-numbered footer at 22 minus i. Header 9 is 10 and footer 9 is 12;
	''' header 1 is 9 and footer 1 is 13; header 2 is 2 and footer 2 is 20.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection9() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(12)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(13)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection8() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(14)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection7() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(15)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection6() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(16)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection5() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(17)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(18)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(19)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(20)
			Return s
		End Get
	End Property
	''' <summary>
	''' The report footer comes before the page footer in this collection, at index 21. That leaves
	''' the page footer as the last entry at 22, giving 23 sections as indexed here.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(21)
			Return s
		End Get
	End Property
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Dim s As CrystalDecisions.CrystalReports.Engine.Section = Me.ReportDefinition.Sections(22)
			Return s
		End Get
	End Property
	''' <summary>
	''' Parameters are fetched by position from DataDefinition.ParameterFields, 0 to 2 in this
	''' class. The property returns whatever object the collection holds at position 0.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_ANIO() As CrystalDecisions.Shared.IParameterField
		Get
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(0)
			Return s
		End Get
	End Property
	''' <summary>
	''' Position 1. If the layout's parameters were reordered, this name would return whichever
	''' parameter now sits second.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_CUENTA() As CrystalDecisions.Shared.IParameterField
		Get
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(1)
			Return s
		End Get
	End Property
	''' <summary>
	''' Position 2 is the last of the three parameters here. The department report below has a
	''' different third parameter at this same position, so code shared by both classes cannot
	''' assume index 2 means the same thing.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> 	Public ReadOnly Property Parameter_NIVEL() As CrystalDecisions.Shared.IParameterField
		Get
			Dim s As CrystalDecisions.Shared.IParameterField = Me.DataDefinition.ParameterFields(2)
			Return s
		End Get
	End Property
End Class
