' Builds a randomly filled two-level tree of menu items for a checkbox tree and supplies two
' visibility converters for its bindings. The ViewModel constructor fills Menus with ten roots,
' each with 3 to 14 children, and checks three fixed children. It then derives each root's
' three-state check from its children. Assigning SelectedMenuItems copies that array into
' SelectedCopy. clsMenuItem raises PropertyChanged only when a value actually changes, and the
' converters turn Boolean flags or tree-node state into Visibility.
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Infragistics.Controls.Menus
''' <summary>
''' ViewModel does not implement INotifyPropertyChanged, so replacing Menus or SelectedCopy is seen
''' by bindings only when they read the property again.
''' </summary>
Public Class ViewModel
    Private _mMenus As ObservableCollection(Of clsMenuItem)
    Public Property Menus As ObservableCollection(Of clsMenuItem)
        Get
            Return _mMenus
        End Get
        Set(value As ObservableCollection(Of clsMenuItem))
            _mMenus = value
        End Set
    End Property
    Private _mSelectedMenuItems() As Object
    Public Property SelectedMenuItems() As Object()
        Get
            Return _mSelectedMenuItems
        End Get
        Set(value() As Object)
            ' When Nothing is assigned, SelectedCopy keeps its previous collection. Otherwise a
            ' new collection is built. Each element goes through an implicit conversion to
            ' clsMenuItem, so any element of another type throws InvalidCastException.
            _mSelectedMenuItems = value
            If _mSelectedMenuItems IsNot Nothing Then
                _mSelectedCopy = New ObservableCollection(Of clsMenuItem)
                For Each item As Object In _mSelectedMenuItems
                    Dim menu As clsMenuItem = item
                    _mSelectedCopy.Add(menu)
                Next
            End If
        End Set
    End Property
    Private _mSelectedCopy As ObservableCollection(Of clsMenuItem)
    Public Property SelectedCopy As ObservableCollection(Of clsMenuItem)
        Get
            Return _mSelectedCopy
        End Get
        Set(value As ObservableCollection(Of clsMenuItem))
            _mSelectedCopy = value
        End Set
    End Property
    ''' <summary>
    ''' AddChildren recurses only while levelNo &lt; NoLevels. CreateData starts it at level 2, so
    ''' with a value of 1 no recursion happens and roots get a single child level.
    ''' </summary>
    Dim NoLevels As Integer = 1
    ''' <summary>
    ''' rnd.Next(10) yields 0 to 9, matching these ten entries. The same description can repeat
    ''' across roots.
    ''' </summary>
    Dim RootList() As String = {"Current Menu",
                                "New Menu",
                                "Old Menu",
                                "Buffet Menu",
                                "Holiday Menu",
                                "Special Menu",
                                "Elegant Menu",
                                "Family Menu",
                                "Small Affair Menu",
                                "Local Menu"}
    Dim ChildList() As String = {"Current Menu Child",
                                  "New Menu Child",
                                  "Old Menu Child",
                                  "Buffet Menu Child",
                                  "Holiday Menu Child",
                                  "Special Menu Child",
                                  "Elegant Menu Child",
                                  "Family Menu Child",
                                  "Small Affair Menu Child",
                                  "Local Menu Child"}
    Sub New()
        'Create some dummy data for the menus with random levels of children
        CreateData()
    End Sub

    Private Sub CreateData()
        Dim rnd As New Random

        Menus = New ObservableCollection(Of clsMenuItem)
        Dim item As clsMenuItem
        For ID As Integer = 0 To 9
            item = New clsMenuItem
            item.ID = ID
            item.Description = RootList(rnd.Next(10))
            item.IsSelected = False
            item.Children = New ObservableCollection(Of clsMenuItem)
            ' Passing 2 makes AddChildren number this root's children 100, 101, and so on, so
            ' child IDs repeat across roots.
            AddChildren(item, 2)
            Menus.Add(item)
        Next
        ' These indexes are always valid because rnd.Next(3, 15) gives every root at least three
        ' children.
        Menus.Item(0).Children.Item(1).IsSelected = True
        Menus.Item(1).Children.Item(0).IsSelected = True
        Menus.Item(1).Children.Item(2).IsSelected = True
        ' Members are accessed late-bound through Object here. For example, root 1 has children 0
        ' and 2 checked out of at least three, so it counts selCount 2 below itemCount and becomes
        ' indeterminate. Root 0 likewise always ends up Nothing.
        For Each root As Object In Menus
            Dim itemCount As Integer = root.Children.Count
            Dim selCount As Integer = 0
            For index As Integer = 0 To root.Children.Count - 1
                Dim myChild As Object = root.Children(index)
                If myChild.IsSelected = True Then
                    selCount = selCount + 1
                End If
            Next
            ' A root with no checked children keeps its False state. A root whose children are all
            ' checked becomes checked, and one with only some checked becomes indeterminate (Nothing).
            If selCount > 0 Then
                If selCount = itemCount Then
                    root.IsSelected = True
                Else
                    root.IsSelected = Nothing
                End If
            End If
        Next
        ' These grandchildren are added after the tri-state pass and are unchecked, so they do not
        ' affect Menus(3)'s state.
        Menus.Item(3).Children(0).Children.Add(New clsMenuItem With {.ID = 100, .Description = "Level 2 Child 1", .IsSelected = False, .Children = New ObservableCollection(Of clsMenuItem)})
        Menus.Item(3).Children(0).Children.Add(New clsMenuItem With {.ID = 101, .Description = "Level 2 Child 2", .IsSelected = False, .Children = New ObservableCollection(Of clsMenuItem)})
    End Sub
    Private Sub AddChildren(ByVal parent As clsMenuItem, ByVal levelNo As Integer)
        Dim rnd As New Random
        ' The upper bound is exclusive, so a parent gets between 3 and 14 children.
        Dim noChildren As Integer = rnd.Next(3, 15)
        Dim child As clsMenuItem
        ' One "0" is appended per level, so level 2 gives "100" and the children get IDs starting
        ' at 100.
        Dim BaseID As String = "1"
        For tmp1 As Integer = 0 To levelNo - 1
            BaseID = BaseID & "0"
        Next
        Dim StartID As Integer = Integer.Parse(BaseID)
        For counter As Integer = 0 To noChildren - 1
            child = New clsMenuItem
            child.ID = StartID + counter
            child.Description = ChildList(rnd.Next(10))
            child.IsSelected = False
            child.Children = New ObservableCollection(Of clsMenuItem)
            If levelNo < NoLevels Then
                AddChildren(child, levelNo + 1)
            End If
            parent.Children.Add(child)
        Next
    End Sub

End Class
''' <summary>
''' clsMenuItem is a tree node whose IsSelected can be True, False, or Nothing, which lets a
''' checkbox show an indeterminate state.
''' </summary>
Public Class clsMenuItem
    Implements INotifyPropertyChanged
    Dim m_id As Integer
    Dim m_Children As ObservableCollection(Of clsMenuItem)
    Property Children() As ObservableCollection(Of clsMenuItem)
        Get
            Return m_Children
        End Get
        Set(value As ObservableCollection(Of clsMenuItem))
            m_Children = value
        End Set
    End Property
    Property ID() As Integer
        Get
            Return m_id
        End Get
        Set(value As Integer)
            ' Each setter returns early on an equal value, so handlers fire only on real changes.
            If m_id = value Then Exit Property
            m_id = value
            Me.OnPropertyChanged("ID")
        End Set
    End Property

    Dim m_description As String
    Property Description() As String
        Get
            Return m_description
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and "" as equal, so changing between them raises
            ' no event.
            If m_description = value Then Exit Property
            m_description = value
            Me.OnPropertyChanged("Description")
        End Set
    End Property
    Dim m_isSelected As Boolean? = False
    Property IsSelected() As Boolean?
        Get
            Return m_isSelected
        End Get
        Set(value As Boolean?)
            ' Nullable.Equals counts Nothing as equal to Nothing and unequal to False. A plain =
            ' on Boolean? would give Nothing in those cases, and the early exit would then fail.
            If Nullable.Equals(m_isSelected, value) Then Exit Property
            m_isSelected = value
            Me.OnPropertyChanged("IsSelected")
        End Set
    End Property
    Dim m_isExpanded As Boolean
    Property IsExpanded() As Boolean
        Get
            Return m_isExpanded
        End Get
        Set(value As Boolean)
            If m_isExpanded = value Then Exit Property
            m_isExpanded = value
            Me.OnPropertyChanged("IsExpanded")
        End Set
    End Property
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(propertyName As String)
        ' Any exception thrown by a handler is swallowed here, so the setter always completes.
        Try
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        Catch
        End Try
    End Sub
End Class
Public Class VisConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The value must be a boxed Boolean, and the parameter text must match exactly, case
        ' included. For example, True with "true" gives Visible, while True with "false", or a
        ' Nothing value, falls through to Collapsed. The parameter is read only after the value
        ' passes the Boolean test.
        If TypeOf (value) Is Boolean AndAlso CBool(value) = True AndAlso parameter.ToString.Equals("true") Then
            Return Windows.Visibility.Visible
        ElseIf TypeOf (value) Is Boolean AndAlso CBool(value) = False AndAlso parameter.ToString.Equals("false") Then
            Return Windows.Visibility.Visible
        End If
        Return Windows.Visibility.Collapsed
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Both converters support one-way bindings only.
        Throw New NotImplementedException
    End Function
End Class
Public Class ItemVisConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            'If the value hasn't updated yet, do nothing.
            Return Binding.DoNothing
        End If

        ' Any non-Boolean value is treated as a XamDataTreeNodeDataContext, and the element is
        ' shown only for nodes that have children.
        If value.GetType IsNot GetType(Boolean) Then
            If CType(value, XamDataTreeNodeDataContext).Node.HasChildren Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        Else
            Return Binding.DoNothing
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function

End Class
