' Stand-in for the point-of-sale host's J2 library: its application object, the controls that
' the plug-in's designer uses (plain Windows Forms controls here), its exception and EqualsAny.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace J2

    Public Module Project_Public
        ''' <summary>The host's application object; Nothing when no host has started.</summary>
        Public oApp As Object
    End Module

    Public Class myLabel : Inherits Label
    End Class

    Public Class myTextBox : Inherits TextBox
        ''' <summary>The hint shown while the box is empty.</summary>
        Public Property CueString As String
    End Class

    Public Class myListBox : Inherits ListBox
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
    End Class

    Public Class myButton : Inherits Button
    End Class

    Namespace J2Errors
        ''' <summary>An error whose message is meant for the user.</summary>
        Public Class myAppException : Inherits Exception
            Public Sub New(message As String)
                MyBase.New(message)
            End Sub
        End Class
    End Namespace

    Public Module J2Extensions
        ''' <summary>True when value equals any of values, compared as values of one type.</summary>
        <Extension>
        Public Function EqualsAny(Of T)(value As T, ParamArray values() As T) As Boolean
            Return values.Contains(value)
        End Function
    End Module

End Namespace
