' Stand-in for the XamDataTree control library, which no registry serves: a plain WPF TreeView
' holding only the members that DataTreeVBNET calls. It is not the library itself.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' A TreeView whose nodes are XamDataTreeNode and whose selected item is handed on as
''' SelectedDataItems.
''' </summary>
Public Class XamDataTree
    Inherits TreeView

    Public Shared ReadOnly SelectedDataItemsProperty As DependencyProperty =
        DependencyProperty.Register("SelectedDataItems", GetType(Object()), GetType(XamDataTree))

    Public Property SelectedDataItems As Object()
        Get
            Return GetValue(SelectedDataItemsProperty)
        End Get
        Set(value As Object())
            SetValue(SelectedDataItemsProperty, value)
        End Set
    End Property

    Protected Overrides Sub OnSelectedItemChanged(e As RoutedPropertyChangedEventArgs(Of Object))
        MyBase.OnSelectedItemChanged(e)
        SelectedDataItems = If(e.NewValue Is Nothing, New Object() {}, New Object() {e.NewValue})
    End Sub

    Protected Overrides Function GetContainerForItemOverride() As DependencyObject
        Return New XamDataTreeNode
    End Function
End Class

''' <summary>
''' A node of the tree. Its DataContext is the data item; its header, which the node template
''' sees, is a XamDataTreeNodeDataContext.
''' </summary>
Public Class XamDataTreeNode
    Inherits TreeViewItem

    Public ReadOnly Property HasChildren As Boolean
        Get
            Return HasItems
        End Get
    End Property

    Protected Overrides Sub OnHeaderChanged(oldHeader As Object, newHeader As Object)
        MyBase.OnHeaderChanged(oldHeader, newHeader)
        If newHeader IsNot Nothing AndAlso TypeOf newHeader IsNot XamDataTreeNodeDataContext Then
            Header = New XamDataTreeNodeDataContext(newHeader, Me)
        End If
    End Sub

    Protected Overrides Function GetContainerForItemOverride() As DependencyObject
        Return New XamDataTreeNode
    End Function
End Class

''' <summary>
''' What a node template binds to: the data item as Data and its node as Node.
''' </summary>
Public Class XamDataTreeNodeDataContext
    Public ReadOnly Property Data As Object
    Public ReadOnly Property Node As XamDataTreeNode

    Public Sub New(data As Object, node As XamDataTreeNode)
        Me.Data = data
        Me.Node = node
    End Sub
End Class
