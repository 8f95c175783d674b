' Stand-in for the point-of-sale host's J2BasePI plug-in base: the snapshot interface and the
' GetStringReference extension.
Imports System.Runtime.CompilerServices

Namespace J2BasePI

    Public Interface iJ2BaseSnapshotData
        Sub TakeSnapshot()
        Sub ClearSnapshot()
        Sub RestoreSnapshot()
    End Interface

    Public Module iJ2BasePluginExtensions
        ''' <summary>The name of an enum value, e.g. "PrePaid".</summary>
        <Extension>
        Public Function GetStringReference(value As [Enum]) As String
            Return value.ToString
        End Function
    End Module

End Namespace
