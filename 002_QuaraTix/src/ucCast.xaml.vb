' A WPF user control for entering cast members: each edit of the entry box splits the text into
' words and fills a list box with slash-joined candidate strings. Enter in the role box raises
' CastToAdd with the selected candidate and the role text, then clears the inputs. Checking the
' divider button disables entry until a divider title is typed; Enter there raises DividerStart
' and re-enables entry. Unchecking raises DividerEnd only if a divider was started. Every handler
' passes exceptions to clsError.ShowError instead of rethrowing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Public Class ucCast
    Public Event CastToAdd(ByVal Name As String, ByVal Role As String)
    Public Event DividerStart(ByVal Name As String)
    Public Event DividerEnd()
    Private lstVariants As List(Of String)
    ''' <summary>
    ''' Set when a divider title is submitted and cleared on uncheck, so DividerEnd is raised only
    ''' for a divider whose DividerStart was raised.
    ''' </summary>
    Private m_DividerEntered As Boolean
    Private Sub txtCastEntry_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtCastEntry.TextChanged
        Try
            ' The candidate list is rebuilt from scratch on every keystroke, so selections made
            ' earlier in the list box are discarded.
            lstVariants = BuildList(txtCastEntry.Text.Trim)
            BuildListbox(lstVariants)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Function BuildList(ByVal Text As String) As List(Of String)
        Dim objReturnList As New List(Of String)
        Try
            ' Split with no arguments splits on whitespace, and repeated spaces yield empty
            ' entries, which the loop below drops so the word count is accurate.
            Dim strSplit() = Text.Split
            Dim objIndividualNodes As New List(Of String)
            For i = 0 To strSplit.Length - 1
                If strSplit(i).Length > 0 Then objIndividualNodes.Add(strSplit(i))
            Next
            ' The number of non-empty words picks the candidates. For example, "John Smith" gives
            ' "John//Smith" and "John Smith//". The Text+"//" forms keep the original spacing
            ' between words.
            Select Case objIndividualNodes.Count
                Case 0
                    'Do nothing
                Case 1
                    objReturnList.Add(objIndividualNodes(0) + "//")
                Case 2
                    objReturnList.Add(objIndividualNodes(0) + "//" + objIndividualNodes(1))
                    objReturnList.Add(Text + "//")
                ' For "a b c" the candidates are "a/b/c", "a//b c", "a b c//" and "a b//c", in
                ' that order, so "a/b/c" is selected first.
                Case 3
                    objReturnList.Add(objIndividualNodes(0) + "/" + objIndividualNodes(1) + "/" + objIndividualNodes(2))
                    objReturnList.Add(objIndividualNodes(0) + "//" + objIndividualNodes(1) + " " + objIndividualNodes(2))
                    objReturnList.Add(Text + "//")
                    objReturnList.Add(objIndividualNodes(0) + " " + objIndividualNodes(1) + "//" + objIndividualNodes(2))
                ' With four or more words the first and last are kept apart. For example, "a b c
                ' d" gives "a/b c/d", "a/b/c d" and "a b c d//".
                Case Else
                    Dim strArray = objIndividualNodes.ToArray
                    objReturnList.Add(strArray(0) + "/" + String.Join(" ", strArray, 1, strArray.Count - 2) + "/" + strArray(strArray.Count - 1))
                    objReturnList.Add(strArray(0) + "/" + String.Join(" ", strArray, 1, strArray.Count - 3) + "/" + strArray(strArray.Count - 2) + " " + strArray(strArray.Count - 1))
                    objReturnList.Add(Text + "//")
            End Select
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
        Return objReturnList

    End Function
    Private Sub BuildListbox(ByVal Variants As List(Of String))
        Try
            lstCastEntry.Items.Clear()
            For Each it In Variants
                lstCastEntry.Items.Add(it)
            Next
            ' The first candidate is selected by default so that Enter in the role box submits
            ' something without the user picking from the list.
            lstCastEntry.SelectedIndex = 0
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The event is raised before the fields are cleared, so handlers receive the values as
    ''' entered.
    ''' </summary>
    Private Sub Submit(ByVal Name As String, ByVal Role As String)
        Try
            RaiseEvent CastToAdd(Name, Role)
            lstCastEntry.Items.Clear()
            txtCastEntry.Text = String.Empty
            txtRole.Text = String.Empty
            txtCastEntry.Focus()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub txtRole_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtRole.GotFocus
        Try
            ' Guarantees a selection before the user can press Enter here, because Submit passes
            ' SelectedItem as the name.
            If lstCastEntry.SelectedIndex = -1 Then lstCastEntry.SelectedIndex = 0
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub txtRole_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtRole.KeyUp
        Try
            If e.Key = System.Windows.Input.Key.Enter Then Submit(lstCastEntry.SelectedItem, txtRole.Text)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub ucCast_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            txtCastEntry.Focus()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub lstCastEntry_PreviewKeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles lstCastEntry.PreviewKeyUp
        Try
            ' Enter on the list submits the selected candidate with an empty role, but only while
            ' the divider button is checked.
            If e.Key = System.Windows.Input.Key.Enter AndAlso btnDivider.IsChecked Then
                Submit(lstCastEntry.SelectedItem, String.Empty)
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnDivider_Checked(sender As Object, e As RoutedEventArgs) Handles btnDivider.Checked
        Try
            txtCastEntry.IsEnabled = False
            lstCastEntry.IsEnabled = False
            txtRole.IsEnabled = False

            dpDivider.Visibility = Windows.Visibility.Visible
            txtDivider.IsEnabled = True
            txtDivider.Focus()

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnDivider_Unchecked(sender As Object, e As RoutedEventArgs) Handles btnDivider.Unchecked
        Try
            ' DividerEnd is raised only if a title was entered; checking and unchecking without
            ' one raises nothing.
            If m_DividerEntered Then
                RaiseEvent DividerEnd()
                m_DividerEntered = False
            End If
            txtCastEntry.IsEnabled = True
            lstCastEntry.IsEnabled = True
            txtRole.IsEnabled = True
            txtDivider.Text = String.Empty
            dpDivider.Visibility = Windows.Visibility.Collapsed
            txtRole.Text = String.Empty
            txtCastEntry.Focus()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub txtDivider_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtDivider.KeyUp
        Try
            If e.Key = System.Windows.Input.Key.Enter Then
                ' The flag is set before the event is raised, so any later uncheck will raise
                ' DividerEnd. The divider box is then locked so only one title is submitted per
                ' check.
                m_DividerEntered = True
                RaiseEvent DividerStart(txtDivider.Text)
                txtDivider.IsEnabled = False
                txtRole.IsEnabled = True
                txtCastEntry.IsEnabled = True
                lstCastEntry.IsEnabled = True

                txtCastEntry.Focus()
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
End Class
