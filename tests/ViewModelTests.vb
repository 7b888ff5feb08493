Imports DataTreeVBNET
Imports Xunit

''' <summary>
''' Checks the sample data a ViewModel builds, how it copies a selection, and when clsMenuItem
''' raises PropertyChanged.
''' </summary>
Public Class ViewModelTests
    ''' <summary>
    ''' Every root description comes from this list, and each child's description is its root's
    ''' description followed by " Child".
    ''' </summary>
    Private ReadOnly RootList As String() = {"Current Menu", "New Menu", "Old Menu", "Buffet Menu", "Holiday Menu",
        "Special Menu", "Elegant Menu", "Family Menu", "Small Affair Menu", "Local Menu"}

    <Fact>
    Public Sub BuildsTheSampleMenus()
        Dim model As New ViewModel
        Assert.Equal(Enumerable.Range(0, 10), model.Menus.Select(Function(m) m.ID))
        For Each root In model.Menus
            Assert.Contains(root.Description, RootList)
            Assert.InRange(root.Children.Count, 3, 14)
            ' Child IDs restart at 100 under each root and count up by one.
            Assert.Equal(Enumerable.Range(100, root.Children.Count), root.Children.Select(Function(c) c.ID))
            Assert.All(root.Children, Sub(c) Assert.Contains(c.Description, RootList.Select(Function(r) r & " Child")))
            Dim checkedCount = root.Children.Where(Function(c) c.IsSelected = True).Count()
            ' A root's IsSelected is three-state: False when no child is checked, True when all
            ' are, and Nothing for a mix.
            Assert.Equal(If(checkedCount = 0, False, If(checkedCount = root.Children.Count, True, New Boolean?)), root.IsSelected)
        Next
        ' Each checked child becomes a pair of its root's ID and its index under that root, in
        ' root order.
        Dim checkedChildren = model.Menus.SelectMany(Function(m) m.Children.Where(Function(c) c.IsSelected = True).Select(Function(c) (m.ID, m.Children.IndexOf(c))))
        Assert.Equal({(0, 1), (1, 0), (1, 2)}, checkedChildren)
        Assert.Equal({100, 101}, model.Menus(3).Children(0).Children.Select(Function(c) c.ID))
        Assert.Empty(model.Menus(3).Children(1).Children)
    End Sub

    <Fact>
    Public Sub CopiesTheSelection()
        Dim model As New ViewModel
        Dim first = model.Menus(0), second = model.Menus(1).Children(0)
        model.SelectedMenuItems = {second, first}
        Dim copy = model.SelectedCopy
        Assert.Equal({second, first}, copy)

        model.SelectedMenuItems = Nothing
        ' Assigning Nothing leaves the previous copy in place.
        Assert.Same(copy, model.SelectedCopy)

        model.SelectedMenuItems = {first}
        Assert.NotSame(copy, model.SelectedCopy)
        ' A new selection gives a new array and leaves the earlier one unchanged.
        Assert.Equal({second, first}, copy)

        Assert.Throws(Of InvalidCastException)(Sub() model.SelectedMenuItems = {first, "not a menu item"})
    End Sub

    <Fact>
    Public Sub RaisesPropertyChangedOncePerNewValue()
        Dim item As New clsMenuItem
        Dim names As New List(Of String)
        AddHandler item.PropertyChanged, Sub(sender, e) names.Add(e.PropertyName)
        ' Each setter runs twice with the same value, so the expected list allows one event per
        ' actual change.
        For Each change In {Sub() item.IsSelected = True, Sub() item.IsSelected = Nothing, Sub() item.IsExpanded = True, Sub() item.Description = "Menu", Sub() item.ID = 7}
            change()
            change()
        Next
        Assert.Equal({"IsSelected", "IsSelected", "IsExpanded", "Description", "ID"}, names)

        ' This handler throws, so the test passes only if the setter keeps the exception from
        ' escaping and still stores the value.
        AddHandler item.PropertyChanged, Sub(sender, e) Throw New InvalidOperationException()
        item.IsSelected = False
        Assert.False(item.IsSelected)
    End Sub
End Class
