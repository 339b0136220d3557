''' <summary>
''' Hosts a cast entry panel (objCast) and a crew entry panel (objCrew) and shows only one of them
''' at a time. Their add and divider events are passed on unchanged as this window's own events, so
''' listeners never reach the panels directly. Right-clicking switches panels and raises SwapTabs
''' with 0 for cast or 1 for crew. Passing CrewOnly to the constructor switches to crew on load,
''' blocks the right-click switch and closes the window after one crew entry is added.
''' </summary>
Public Class WinEntry
#Region "Events"
    Public Event CastnameToAdd(Name As String, Role As String)
    Public Event CrewnameToAdd(Name As String, Category As String, Role As String)
    Public Event DividerEnd()
    Public Event DividerStart(Name As String)
    Public Event SwapTabs(DesiredTab As Integer)
#End Region
#Region "Declarations & Initialization"
    ''' <summary>
    ''' Set only by the constructor, this flag controls three things: the switch on load, the
    ''' right-click block and the close after a crew add.
    ''' </summary>
    Private m_CrewEdit As Boolean
    Public Sub New(Optional CrewOnly As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If CrewOnly Then
            m_CrewEdit = True
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The setter changes visibility without raising SwapTabs, unlike ChangeEntryType, so a
    ''' listener's tab is not kept in step by it; the getter returns False if an error is shown.
    ''' </summary>
    Public Property ShowCrew As Boolean
        Get
            Try
                Return objCrew.Visibility = Windows.Visibility.Visible
            Catch ex As Exception
                clsError.ShowError(ex)
                Return False
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                If value Then
                    objCrew.Visibility = Windows.Visibility.Visible
                    objCast.Visibility = Windows.Visibility.Hidden
                Else
                    objCrew.Visibility = Windows.Visibility.Hidden
                    objCast.Visibility = Windows.Visibility.Visible
                End If
            Catch ex As Exception
                clsError.ShowError(ex)
            End Try
        End Set
    End Property
#Region "Controls"
    Private Sub btnClose_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The choice rests only on the cast panel: if it is visible, crew is shown and SwapTabs(1) is
    ''' raised; otherwise, even when neither panel is visible, cast is shown and SwapTabs(0) is
    ''' raised.
    ''' </summary>
    Private Sub ChangeEntryType()
        Try
            If objCast.Visibility = Windows.Visibility.Visible Then
                objCast.Visibility = Windows.Visibility.Hidden
                objCrew.Visibility = Windows.Visibility.Visible
                RaiseEvent SwapTabs(1)
            Else
                objCrew.Visibility = Windows.Visibility.Hidden
                objCast.Visibility = Windows.Visibility.Visible
                RaiseEvent SwapTabs(0)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objCast_CastToAdd(Name As String, Role As String) Handles objCast.CastToAdd
        Try
            RaiseEvent CastnameToAdd(Name, Role)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub objCast_DividerEnd() Handles objCast.DividerEnd
        RaiseEvent DividerEnd()
    End Sub
    Private Sub objCast_DividerStart(Name As String) Handles objCast.DividerStart
        RaiseEvent DividerStart(Name)
    End Sub
    ''' <summary>
    ''' The event is raised before closing, so in crew-only mode listeners get the entry while the
    ''' window is still open.
    ''' </summary>
    Private Sub objCrew_CrewToAdd(Name As String, Category As String, Role As String) Handles objCrew.CrewToAdd
        Try
            RaiseEvent CrewnameToAdd(Name, Category, Role)
            If m_CrewEdit Then
                Me.Close()
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
#Region "Mouse Handlers"
    ''' <summary>
    ''' Because ChangeEntryType toggles, crew ends up visible here only if the cast panel is the
    ''' visible one at load.
    ''' </summary>
    Private Sub WinEntry_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        If m_CrewEdit Then
            ChangeEntryType()
        End If
    End Sub
    Private Sub WinEntry_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles MyBase.MouseDown
        Try
            If e.ChangedButton = Windows.Input.MouseButton.Left Then
                Me.DragMove()
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
    Private Sub WinEntry_MouseUp(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles MyBase.MouseUp
        Try
            ' Marking the event handled stops the right-click from going on to other handlers,
            ' whether or not a switch happened.
            If e.ChangedButton = Windows.Input.MouseButton.Right And m_CrewEdit = False Then
                ChangeEntryType()
            End If
            e.Handled = True
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Passes the values on to the crew panel, for example to fill it before an edit.
    ''' </summary>
    Public Sub SetCrew(Name As String, Category As String, Role As String)
        Try
            objCrew.SetCrew(Name, Category, Role)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub
End Class
