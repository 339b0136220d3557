' A crew-entry control: typed name text is turned into several slash-separated name variants shown
' in a list, a category choice fills the role list, and pressing Enter in the role box raises
' CrewToAdd with the chosen variant, category and role. Typing rebuilds the variants through
' BuildList and BuildListbox, and a category change rebuilds the roles through BuildRoles. After
' the event is raised the control resets itself. SetCrew fills the same controls from outside, and
' those assignments fire the same change handlers.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucCrew
  '------------------------------------------------------------------------------
  '- Delegates ----------------------------------------------------------------
  '------------------------------------------------------------------------------
  Public Delegate Sub CrewToAddEventHandler(Name As String, Category As String, Role As String)
  '------------------------------------------------------------------------------
  '- Events -------------------------------------------------------------------
  '------------------------------------------------------------------------------
  Public Event CrewToAdd As CrewToAddEventHandler
  '------------------------------------------------------------------------------
  '- Properties ---------------------------------------------------------------
  '------------------------------------------------------------------------------
  Dim lstVariants As List(Of String)
  '------------------------------------------------------------------------------
  '- Methods ------------------------------------------------------------------
  '------------------------------------------------------------------------------
  Private Function BuildList(Text As String) As List(Of String)
    Dim lstReturn As New List(Of String)
    Try
      '--- Build a list of variants on the name, some common crew name forms --------------
      Dim sList As String() = Text.Split(New Char() {})
      Dim lstFinal As New List(Of String)
      ' Drops the empty pieces left by runs of whitespace, so only the word count drives the case
      ' below.
      For i As Integer = 0 To sList.Length - 1
        If sList(i).Length > 0 Then
          lstFinal.Add(sList(i))
        End If
      Next
      ' No words gives an empty list. For "A B C" the result is "A/B/C", "A//B C", "A B C//", "A
      ' B//C", where the third item uses the original text, spacing included.
      Select Case lstFinal.Count
        Case 0
        Case 1
          lstReturn.Add(lstFinal(0) & "//")
        Case 2
          lstReturn.Add(lstFinal(0) & "//" & lstFinal(1))
          lstReturn.Add(Text & "//")
        Case 3
          lstReturn.Add(lstFinal(0) & "/" & lstFinal(1) & "/" & lstFinal(2))
          lstReturn.Add(lstFinal(0) & "//" & lstFinal(1) & " " & lstFinal(2))
          lstReturn.Add(Text & "//")
          lstReturn.Add(lstFinal(0) & " " & lstFinal(1) & "//" & lstFinal(2))
        ' Four or more words, e.g. "A B C D": "A/B C/D" joins the middle words, "A/B/C D" keeps
        ' the last two together, then "A B C D//".
        Case Else
          Dim s As String() = lstFinal.ToArray
          lstReturn.Add(s(0) & "/" &
                        String.Join(" ", s, 1, s.Count - 2) & "/" &
                        s(s.Count - 1))
          lstReturn.Add(s(0) & "/" &
                        String.Join(" ", s, 1, s.Count - 3) & "/" &
                        s(s.Count - 2) & " " & s(s.Count - 1))
          lstReturn.Add(Text & "//")
      End Select
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
    Return lstReturn
  End Function

  ''' <summary>
  ''' Replaces every list item, so stale variants from earlier text never remain.
  ''' </summary>
  Private Sub BuildListbox(Variants As List(Of String))
    Try
      lstCrewEntry.Items.Clear()
      For Each s As String In Variants
        lstCrewEntry.Items.Add(s)
      Next
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' The category strings must match the ComboBoxItem contents exactly. "Other" gets no specific
  ''' roles and ends with just "Other".
  ''' </summary>
  Private Sub BuildRoles(Category As String)
    Try
      With cboRole.Items
        .Clear()
        Select Case Category
          Case "Direction"
            .Add("Director")
          Case "Writing"
            .Add("Original Material By")
            .Add("Screenwriter")
            .Add("Writer")
            .Add("Original Characters By")
            .Add("Created By")
            .Add("Developed By")
            .Add("Story By")
          Case "Production"
            .Add("Producer")
            .Add("Executive Producer")
          Case "Cinematography"
            .Add("Director of Photography")
            .Add("Cinematographer")
          Case "Film Editing"
            .Add("Film Editor")
          Case "Music"
            .Add("Composer")
            .Add("Song Writer")
            .Add("Theme By")
          Case "Sound"
            .Add("Sound")
            .Add("Sound Designer")
            .Add("Supervising Sound Editor")
            .Add("Sound Editor")
            .Add("Sound Re-Recording Mixer")
            .Add("Production Sound Mixer")
          Case "Art"
            .Add("Production Designer")
            .Add("Art Director")
            .Add("Costume Designer")
            .Add("Make-up Artist")
            .Add("Visual Effects")
            .Add("Make-up Effects")
            .Add("Creature Design")
          Case "Other"
          Case Else
            ' Thrown before "Other" is added and before a role is selected, so the role list stays
            ' empty after the error is shown.
            Throw New Exception("Unexpected category: " & Category)
        End Select
        ' Appended for every known category, so the role list is never empty after a successful
        ' build.
        .Add("Other")
      End With
      ' Preselects the first role, so pressing Enter right after picking a category already has a
      ' role.
      cboRole.SelectedIndex = 0
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Private Sub cboCategory_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboCategory.SelectionChanged
    Try
      If cboCategory.SelectedIndex >= 0 Then
        ' Items are ComboBoxItem objects, so the category string is read from Content rather than
        ' from SelectedItem itself.
        BuildRoles(CType(CType(cboCategory.SelectedItem, ComboBoxItem).Content, String))
      Else
        ' A cleared category, as after a submit, leaves no roles to choose from.
        cboRole.Items.Clear()
      End If

      ' Makes sure a name variant is chosen whenever the category changes.
      If lstCrewEntry.SelectedIndex = -1 Then lstCrewEntry.SelectedIndex = 0
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Private Sub cboRole_KeyUp(sender As Object, e As KeyEventArgs) Handles cboRole.KeyUp
    Try
      If e.Key = Key.Return Then
        ' The category and role must both be set. The name is whatever variant is selected in the
        ' list.
        If cboCategory.SelectedIndex >= 0 AndAlso cboRole.SelectedIndex >= 0 Then
          Dim Name As String = CType(lstCrewEntry.SelectedItem, String)
          Dim Category As String = CType(CType(cboCategory.SelectedItem, ComboBoxItem).Content, String)
          Dim Role As String = CType(cboRole.SelectedItem, String)
          RaiseEvent CrewToAdd(Name, Category, Role)
          ' Clearing the text fires TextChanged, which empties the variant list.
          txtCrewEntry.Text = String.Empty
          cboRole.SelectedIndex = -1
          ' This fires SelectionChanged with index -1, which clears the role items.
          cboCategory.SelectedIndex = -1
          ' Display text is set after the selections are cleared, so it isn't overwritten by those
          ' changes.
          cboCategory.Text = "Category"
          cboRole.Text = "Role"
          txtCrewEntry.Focus()
        End If
      End If
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Private Sub lstCrewEntry_LostFocus(sender As Object, e As RoutedEventArgs) Handles lstCrewEntry.LostFocus
    Try
      ' Falls back to the first variant when focus leaves the list with nothing selected.
      If lstCrewEntry.SelectedIndex = -1 Then lstCrewEntry.SelectedIndex = 0
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Private Sub txtCrewEntry_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtCrewEntry.TextChanged
    Try
      ' Runs on every keystroke. The text is trimmed before the variants are built.
      lstVariants = BuildList(txtCrewEntry.Text.Trim)
      BuildListbox(lstVariants)
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Private Sub ucCrew_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
    Try
      ' Selecting the first category fires SelectionChanged, so roles are filled before the user
      ' types.
      cboCategory.SelectedIndex = 0
      txtCrewEntry.Focus()
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub

  Public Sub SetCrew(Name As String, Category As String, Role As String)
    Try
      ' Setting the text fires TextChanged, so the variants exist before the category and role are
      ' matched.
      txtCrewEntry.Text = Name
      ' A category change rebuilds cboRole, so the role search must come after this loop. When
      ' nothing matches, the previous selection stays.
      For i As Integer = 0 To cboCategory.Items.Count - 1
        If CType(CType(cboCategory.Items(i), ComboBoxItem).Content, String) = Category Then
          cboCategory.SelectedIndex = i
        End If
      Next
      ' Roles are matched as exact strings. When two match, the later one is selected.
      For i As Integer = 0 To cboRole.Items.Count - 1
        If CType(cboRole.Items(i), String) = Role Then
          cboRole.SelectedIndex = i
        End If
      Next
    Catch ex As Exception
      clsError.ShowError(ex)
    End Try
  End Sub
End Class
