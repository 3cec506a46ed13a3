' Stand-in for the shared Office library (Microsoft.Office.Core), part of the Office host that is
' not rebuilt here: a plain replacement holding only what 002, 003 and the host's part call.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoFalse
        msoTrue
    End Enum

    ''' <summary>The command bars that a host offers, by name.</summary>
    Public Class CommandBars

        Private ReadOnly bars As New Dictionary(Of String, CommandBar)

        Public Sub New(ParamArray names() As String)
            For Each name As String In names
                bars(name) = New CommandBar
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As CommandBar
            Get
                Return bars(name)
            End Get
        End Property

    End Class

    Public Class CommandBar
        Public ReadOnly Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Inherits List(Of CommandBarButton)

        Public Shadows Function Add() As CommandBarButton
            Add = New CommandBarButton(Me)
            MyBase.Add(Add)
        End Function

    End Class

    Public Class CommandBarButton

        Private ReadOnly bar As CommandBarControls
        Public Caption As String

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Public Sub New(ByVal bar As CommandBarControls)
            Me.bar = bar
        End Sub

        ''' <summary>Clicks the button, as a user would.</summary>
        Public Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub

        Public Sub Delete()
            bar.Remove(Me)
        End Sub

    End Class

End Namespace
