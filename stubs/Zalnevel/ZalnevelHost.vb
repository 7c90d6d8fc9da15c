' Stand-in for the host school-management system's library: the extra's assembly attribute and the
' event-log lookup values that the program passes to the host; not the real library.

''' <summary>
''' Describes the extra to the host that loads it. The host reads it; the program only declares it.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public NotInheritable Class ZalnevelAssemblyAttribute
    Inherits Attribute

    Public Sub New(buildConfiguration As String, productId As String, extraId As String,
                   minimumVersions As String(), startModes As String(), runModes As String(),
                   isHidden As Boolean, title As String, helpUrl As String, iconName As String, sortOrder As Integer)
    End Sub
End Class

''' <summary>
''' Lookup values of the host's event log, as the program writes them into G_EventLog.
''' </summary>
Public NotInheritable Class ZalnevelLookupTable
    Public Enum EventLogSeverity
        Escalating_Errors = 1
    End Enum

    Public Enum EventLogType
        None = 0
    End Enum

    Public Enum ApplicationComponent
        Kinder_Connect = 25
    End Enum
End Class
