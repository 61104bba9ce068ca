' Defines a typed Crystal Reports class tied to an embedded .rpt resource, plus a designer
' component that implements ICachedReport to describe how that report is cached and to build new
' instances of it. Every property setter in both classes discards its value, so the resource
' names, generator flag and cache settings stay fixed whatever a caller or the designer assigns.
' The component's CreateReport builds a fresh TestReport and hands it the component's own Site.
' The Section1 to Section5 accessors index the report definition's sections by position.
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel

''' <summary>
''' Strongly typed report whose embedded resource is fixed; the parameterless constructor adds no
''' setup of its own.
''' </summary>
Public Class TestReport
    Inherits ReportClass

    Public Sub New()
    End Sub

    ''' <summary>
    ''' ResourceName gives the bare file name, while FullResourceName below adds the namespace
    ''' prefix used for the embedded resource.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "TestReport.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Return "VBForms.TestReport.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Section1 to Section5 are hidden from the property grid and from designer serialization; each
    ''' maps to a zero-based position in Sections, so they assume the report definition has at least
    ''' five sections.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    <Browsable(False)> _
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    <Browsable(False)> _
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    <Browsable(False)> _
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    <Browsable(False)> _
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
End Class

''' <summary>
''' Component wrapper whose ICachedReport properties return constants, so the cache policy cannot be
''' changed at run time.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedTestReport
    Inherits Component
    Implements ICachedReport

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Always reports the report as cacheable; assigning False has no effect.
    ''' </summary>
    Public Overridable Overloads Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public Overridable Overloads Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Timeout comes from the shared constant rather than from any value set on this instance.
    ''' </summary>
    Public Overridable Overloads Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Builds a new report on every call and copies this component's Site to it, so the report
    ''' shares the component's container context.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim report = New TestReport
        report.Site = Me.Site
        Return report
    End Function

    ''' <summary>
    ''' Returns Nothing whatever the request holds, so no request-specific text is contributed to
    ''' the key.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        'The default cache Key is ""
        Return Nothing
    End Function

End Class
