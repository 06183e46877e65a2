' Stand-in for Office's shared type library (Microsoft.Office.Core): command bars and document
' properties, kept in memory. A click or a choice is Execute() on the control; setting ListIndex
' from code raises nothing.
Namespace Microsoft.Office.Core

    Public Enum MsoBarPosition
        msoBarBottom
        msoBarFloating
    End Enum

    Public Enum MsoControlType
        msoControlButton
        msoControlDropdown
        msoControlComboBox
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIcon
        msoButtonCaption
    End Enum

    Public Enum MsoBarProtection
        msoBarNoProtection
        msoBarNoCustomize
    End Enum

    Public Enum MsoDocProperties
        msoPropertyTypeBoolean
    End Enum

    Public Class CommandBars
        Friend ReadOnly List As New List(Of CommandBar)

        ''' <summary>Throws when there is no bar of that name.</summary>
        Default Public ReadOnly Property Item(Index As String) As CommandBar
            Get
                ' Only a name is accepted here; in Office, a 1-based number works too.
                Return List.First(Function(bar) bar.Name = Index)
            End Get
        End Property

        ''' <summary>
        ''' MenuBar and Temporary are ignored, and a name already in use adds a second bar beside
        ''' the first, where Office raises an error.
        ''' </summary>
        Public Function Add(Optional Name As String = Nothing, Optional Position As MsoBarPosition = MsoBarPosition.msoBarFloating,
                            Optional MenuBar As Object = Nothing, Optional Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(Me, Name, Position)
            List.Add(bar)
            Return bar
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly Bars As CommandBars
        Public ReadOnly Property Name As String
        Public ReadOnly Property Position As MsoBarPosition
        Public ReadOnly Property Controls As New CommandBarControls
        Public Property Protection As MsoBarProtection
        Public Property Visible As Boolean
        Public Property Enabled As Boolean = True

        Friend Sub New(Bars As CommandBars, Name As String, Position As MsoBarPosition)
            Me.Bars = Bars
            Me.Name = Name
            Me.Position = Position
        End Sub

        ''' <summary>Throws when the bar is already deleted.</summary>
        Public Sub Delete()
            If Not Bars.List.Remove(Me) Then Throw New InvalidOperationException("The command bar " & Name & " was deleted.")
        End Sub
    End Class

    Public Class CommandBarControls
        Friend ReadOnly List As New List(Of CommandBarControl)

        Default Public ReadOnly Property Item(Index As Integer) As CommandBarControl
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>
        ''' Id, Parameter, Before and Temporary are ignored, so the control always goes last, where
        ''' Office puts it ahead of the control at Before.
        ''' </summary>
        Public Function Add(Optional Type As MsoControlType = MsoControlType.msoControlButton, Optional Id As Object = Nothing,
                            Optional Parameter As Object = Nothing, Optional Before As Object = Nothing,
                            Optional Temporary As Object = Nothing) As CommandBarControl
            Dim control As CommandBarControl
            If Type = MsoControlType.msoControlButton Then control = New CommandBarButton() Else control = New CommandBarComboBox()
            control.Type = Type
            control.Controls = Me
            List.Add(control)
            Return control
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Friend Controls As CommandBarControls
        Public Property Type As MsoControlType
        Public Property Caption As String

        Public Sub Delete()
            Controls.List.Remove(Me)
        End Sub

        ''' <summary>The user's click or choice.</summary>
        Public MustOverride Sub Execute()
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl

        Public Event Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Public Property Style As MsoButtonStyle
        Public Property FaceId As Integer

        Public Overrides Sub Execute()
            Dim cancelDefault As Boolean
            RaiseEvent Click(Me, cancelDefault)
        End Sub
    End Class

    Public Class CommandBarComboBox
        Inherits CommandBarControl

        Public Event Change(Ctrl As CommandBarComboBox)
        Private ReadOnly Items As New List(Of String)
        ''' <summary>1-based; 0 selects nothing.</summary>
        Public Property ListIndex As Integer

        Public Sub Clear()
            Items.Clear()
            ListIndex = 0
        End Sub

        Public Sub AddItem(Text As String)
            Items.Add(Text)
        End Sub

        ''' <summary>
        ''' Read-only here, while in Office List can also set an entry.
        ''' </summary>
        Public ReadOnly Property List(Index As Integer) As String
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public ReadOnly Property ListCount As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The user chooses the entry at ListIndex.</summary>
        Public Overrides Sub Execute()
            RaiseEvent Change(Me)
        End Sub
    End Class

    Public Class DocumentProperties
        Private ReadOnly List As New List(Of DocumentProperty)

        ''' <summary>Throws when there is no such property.</summary>
        Default Public ReadOnly Property Item(Index As String) As DocumentProperty
            Get
                Return List.First(Function(p) p.Name = Index)
            End Get
        End Property

        ''' <summary>
        ''' LinkToContent and Type are ignored: only the name and the value are kept.
        ''' </summary>
        Public Function Add(Name As String, LinkToContent As Boolean, Optional Type As MsoDocProperties = MsoDocProperties.msoPropertyTypeBoolean,
                            Optional Value As Object = Nothing) As DocumentProperty
            Dim p As New DocumentProperty(Name) With {.Value = Value}
            List.Add(p)
            Return p
        End Function
    End Class

    Public Class DocumentProperty
        Public ReadOnly Property Name As String
        Public Property Value As Object

        Friend Sub New(Name As String)
            Me.Name = Name
        End Sub
    End Class

End Namespace
