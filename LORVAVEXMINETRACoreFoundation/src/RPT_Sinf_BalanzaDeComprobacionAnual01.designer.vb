Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Public Class RPT_Sinf_BalanzaDeComprobacionAnual01
    Inherits ReportClass
    
    Public Overrides Property ResourceName() As String
        Get
            Return StringTable.Lookup(1344420900)
        End Get
        Set
            'Do nothing
        End Set
    End Property
    
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return true
        End Get
        Set
            'Do nothing
        End Set
    End Property
    
    Public Overrides Property FullResourceName() As String
        Get
            Return StringTable.Lookup(1344420884)
        End Get
        Set
            'Do nothing
        End Set
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property ReportHeaderSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(0)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property PageHeaderSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(1)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupHeaderSection9() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(2)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupHeaderSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(3)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property GroupHeaderSection2() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(4)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property GroupHeaderSection3() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(5)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupHeaderSection4() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(6)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property GroupHeaderSection5() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(7)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property GroupHeaderSection6() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(8)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupHeaderSection7() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(9)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupHeaderSection8() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(10)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property DetailSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(11)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection8() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(12)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection7() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(13)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection6() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(14)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection5() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(15)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection4() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(16)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(17)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property GroupFooterSection2() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(18)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(19)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property GroupFooterSection9() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(20)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(21)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property PageFooterSection1() As Section
        Get
            Dim s as Section = Me.ReportDefinition.Sections(22)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property Parameter_ANIO() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(0)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property Parameter_MES() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(1)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property Parameter_DEPTO() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(2)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_CUENTACONTABLE() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(3)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property Parameter_AGRUPAR_COLECTIVAS() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(4)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_QUITAR_CEROS() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(5)
            Return s
        End Get
    End Property
    
    <Browsable(false),  _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Parameter_NIVEL() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(6)
            Return s
        End Get
    End Property
    
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden),  _
     Browsable(false)>  _
    Public ReadOnly Property Parameter_MESFINAL() As IParameterField
        Get
            Dim s as IParameterField = Me.DataDefinition.ParameterFields(7)
            Return s
        End Get
    End Property
End Class
