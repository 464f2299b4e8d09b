' Stand-in for the control arrays of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility),
' which is not to be had here: only the members that the program calls, written from its callers.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' Controls of one kind under one name, each at the index the designer gave it.
    ''' </summary>
    Public MustInherit Class ControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_controls As New Dictionary(Of Short, T)

        Protected Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            m_controls(Index) = o
            Join(o)
        End Sub

        ''' <summary>
        ''' Where an array raises an event of its controls, it hands its handlers on here.
        ''' </summary>
        Protected Overridable Sub Join(ByVal o As T)
        End Sub

        Public Function GetIndex(ByVal o As Object) As Short
            Return m_controls.First(Function(pair) pair.Value Is o).Key
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return m_controls(Index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits ControlArray(Of CheckBox)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    ''' <summary>
    ''' Raises Click for any of its buttons, with the clicked button as sender.
    ''' </summary>
    Public Class ButtonArray
        Inherits ControlArray(Of Button)

        Public Event Click As EventHandler

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub Join(ByVal o As Button)
            AddHandler o.Click, Sub(sender, e) RaiseEvent Click(sender, e)
        End Sub
    End Class

    Public Class LabelArray
        Inherits ControlArray(Of Label)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArray(Of RadioButton)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    ''' <summary>
    ''' Raises DragEnter and DragDrop for any of its boxes, with the box as sender.
    ''' </summary>
    Public Class TextBoxArray
        Inherits ControlArray(Of TextBox)

        Public Event DragEnter As DragEventHandler
        Public Event DragDrop As DragEventHandler

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub Join(ByVal o As TextBox)
            AddHandler o.DragEnter, Sub(sender, e) RaiseEvent DragEnter(sender, e)
            AddHandler o.DragDrop, Sub(sender, e) RaiseEvent DragDrop(sender, e)
        End Sub
    End Class

End Namespace
