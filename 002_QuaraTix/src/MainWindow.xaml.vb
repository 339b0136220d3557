''' <summary>
''' Cast and crew lists, filled from a WinEntry window that this window owns. Rows are string
''' arrays: name and role for cast, name, category and role for crew.
''' </summary>
Class MainWindow
    ''' <summary>
    ''' The entry window that is not modal; it is Nothing whenever none is open, so btnEntry_Click
    ''' keeps at most one at a time.
    ''' </summary>
    Private WithEvents objEntry As WinEntry
    ''' <summary>
    ''' A modal window created for each double-click to edit one crew row; its events reach only the
    ''' objCrewEdit handlers, never those of objEntry.
    ''' </summary>
    Private WithEvents objCrewEdit As WinEntry
    ' Crew row that objCrewEdit replaces.
    Private m_CrewRow As Integer

    Private Sub MainWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            Me.Title = CType(Application.Current, Application).Info.Title
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnAbout.Click
        Try
            Dim objAbout As New ucAbout
            ' The about box is given this program's assembly to describe.
            objAbout.Show(System.Reflection.Assembly.GetExecutingAssembly)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnEntry_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnEntry.Click
        Try
            ' A second click brings the open window forward instead of creating another.
            If objEntry Is Nothing Then
                objEntry = New WinEntry With {.Owner = Me}
                ' ShowCrew is true only while tab index 1 is selected.
                objEntry.ShowCrew = (tabMain.SelectedIndex = 1)
                objEntry.Show()
            Else
                objEntry.Activate()
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub tabMain_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles tabMain.SelectionChanged
        Try
            ' Keeps an open entry window in step with the selected tab; nothing happens while none
            ' is open.
            If objEntry IsNot Nothing Then objEntry.ShowCrew = (tabMain.SelectedIndex = 1)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub lstCrew_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstCrew.MouseDoubleClick
        Try
            ' Kept in the field because the objCrewEdit handlers read and replace this row later;
            ' -1 means no row is selected, so no editor opens.
            m_CrewRow = lstCrew.SelectedIndex
            If m_CrewRow = -1 Then Exit Sub
            objCrewEdit = New WinEntry(CrewOnly:=True) With {.Owner = Me}
            ' ShowDialog blocks until the editor closes, so m_CrewRow cannot change during the
            ' edit.
            objCrewEdit.ShowDialog()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
#Region "WinEntry Handlers"
    Private Sub objEntry_Closed(sender As Object, e As EventArgs) Handles objEntry.Closed
        ' Clearing the reference lets the next button click create a fresh window, since a closed
        ' WPF window cannot be shown again.
        objEntry = Nothing
    End Sub
    Private Sub objEntry_SwapTabs(DesiredTab As Integer) Handles objEntry.SwapTabs
        Try
            ' Changing the tab here raises tabMain_SelectionChanged, which sets ShowCrew on the
            ' entry window to match.
            tabMain.SelectedIndex = DesiredTab
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objEntry_CastnameToAdd(Name As String, Role As String) Handles objEntry.CastnameToAdd
        Try
            ' Cast rows hold two strings, name then role.
            lstCast.Items.Add(New String() {Name, Role})
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objEntry_DividerStart(Name As String) Handles objEntry.DividerStart
        Try
            ' A heading row with an empty role; for example, Name "Act 1" gives "--- Act 1 ---".
            lstCast.Items.Add(New String() {"--- " & Name & " ---", String.Empty})
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objEntry_DividerEnd() Handles objEntry.DividerEnd
        Try
            ' Plain closing divider row, matching the heading's empty role.
            lstCast.Items.Add(New String() {"---", String.Empty})
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objEntry_CrewnameToAdd(Name As String, Category As String, Role As String) Handles objEntry.CrewnameToAdd
        Try
            lstCrew.Items.Add(New String() {Name, Category, Role})
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objCrewEdit_ContentRendered(sender As Object, e As EventArgs) Handles objCrewEdit.ContentRendered
        Try
            ' Filled once ucCrew's Loaded has selected its first category, which would undo it.
            Dim row As String() = lstCrew.Items(m_CrewRow)
            ' Row order is name, category, role, as written by both CrewnameToAdd handlers.
            objCrewEdit.SetCrew(row(0), row(1), row(2))
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objCrewEdit_CrewnameToAdd(Name As String, Category As String, Role As String) Handles objCrewEdit.CrewnameToAdd
        Try
            ' Replaces the edited row in place instead of adding one, so the row keeps its
            ' position in the list.
            lstCrew.Items(m_CrewRow) = New String() {Name, Category, Role}
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
#End Region
End Class
