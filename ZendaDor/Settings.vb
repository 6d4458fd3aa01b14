Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms.DataVisualization.Charting
Imports SourceGrid

<Serializable> Public Class Settings

    ''' <summary>
    ''' Everything saved by Save and restored by Load lives in this dictionary, keyed by dotted
    ''' strings such as "key.position".
    ''' </summary>
    Public Data As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Kept out of serialization so listeners are never written with the settings.
    ''' </summary>
    <NonSerialized()> Public Event SettingsChanged As EventHandler(Of ItemEventArgs)

    Public Sub New()
        Me.Data = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Position and size are stored only while the window is Normal, so a maximized or minimized
    ''' form keeps the earlier normal bounds and saves only its state. Size is stored only for
    ''' sizable borders.
    ''' </summary>
    Public Sub SaveFormSettings(ByVal frm As Form, ByVal key As String, Optional ByVal blnChangeEvent As Boolean = False, Optional ByVal blnIgnoreChildrenControls As Boolean = False)

        Select Case frm.WindowState
            Case FormWindowState.Normal
                SaveSetting(key & ".windowstate", frm.WindowState)
                SaveSetting(key & ".position", frm.Location)
                Select Case frm.FormBorderStyle
                    Case FormBorderStyle.Sizable, FormBorderStyle.SizableToolWindow
                        SaveSetting(key & ".size", frm.Size)
                End Select
            Case FormWindowState.Maximized, FormWindowState.Minimized
                SaveSetting(key & ".windowstate", frm.WindowState)
        End Select

        ' Walks the child controls in save mode using the same key as prefix.
        If Not blnIgnoreChildrenControls Then ControlRec(key, frm, True)

        If blnChangeEvent Then
            OnSettingsChanged(New ItemEventArgs(Me.Data))
        End If

    End Sub

    ''' <summary>
    ''' Applies the saved window state first, then builds the target rectangle from the saved
    ''' position and, for sizable forms, the saved size, starting from the current bounds for
    ''' anything missing.
    ''' </summary>
    Public Sub LoadFormSettings(ByVal frm As Form, ByVal key As String, Optional ByVal blnIgnoreChildrenControls As Boolean = False)

        If Exists(key & ".windowstate") Then frm.WindowState = LoadSetting(Of FormWindowState)(key & ".windowstate", FormWindowState.Normal)

        'Screen bounds in which the internal rectangle should be placed
        Dim rectScreenBounds As Rectangle = Screen.FromControl(frm).Bounds

        Dim rectApp As New Rectangle(frm.Location, frm.Size)

        If Exists(key & ".position") Then
            Dim ptLocation As Point? = LoadSetting(Of Point?)(key & ".position", Nothing)
            If ptLocation.HasValue Then rectApp.Location = ptLocation.Value
        End If

        Select Case frm.FormBorderStyle
            Case FormBorderStyle.Sizable, FormBorderStyle.SizableToolWindow
                If Exists(key & ".size") Then
                    Dim szApp As Size? = LoadSetting(Of Size?)(key & ".size", Nothing)
                    If szApp.HasValue Then rectApp.Size = szApp.Value
                End If
        End Select

        'formsize' property of a form contains the size of entire form including windows caption and borders
        'clientsize' property only includes actual window size excluding caption and borders

        'Screen.WorkingArea will return the screen size excluding the taskbar area
        'Actually screen height is from 0 to 1185 and taskbar height is 47 pixels 
        'But working area is from 0 to 1138 which gives 47 as height of the taskbar
        'Screen.Bounds means from (0,0) to (screenwidth, screenheight)
        'Screen.WorkingArea means from (0, 0) to (screenwidth, screenheight - taskbar height)

        Dim blnScreenTest As Boolean = False

        ' The restored rectangle must fit wholly inside the working area of some screen; a partial
        ' overlap, such as a window left on a monitor that is now unplugged, fails the test.
        For Each itmScreen As Screen In Screen.AllScreens
            If itmScreen.WorkingArea.Contains(rectApp) Then
                blnScreenTest = True
                Exit For
            End If
        Next

        If Not blnScreenTest Then
            'Screen in witch form must be placed
            Dim rectScreen As Rectangle = Screen.FromControl(frm).WorkingArea

            'optionally you can check if the form has parent
            If frm.ParentForm IsNot Nothing Then rectScreen = New Rectangle(frm.ParentForm.Location, frm.ParentForm.Size)

            ' Centres the form on the target area, and Math.Max keeps an oversized form at its
            ' top-left edge. Example: area 0,0 1920x1040 and form 800x600 give location (560,220).
            rectApp.Location = New Point(rectScreen.X + Math.Max(0, CInt((rectScreen.Width - rectApp.Width) / 2)), rectScreen.Y + Math.Max(0, CInt((rectScreen.Height - rectApp.Height) / 2)))
        End If

        frm.Location = rectApp.Location
        frm.Size = rectApp.Size

        ' Restores splitter, column and tab settings after the form bounds are set.
        If Not blnIgnoreChildrenControls Then ControlRec(key, frm, False)
    End Sub

    ''' <summary>
    ''' Only serializable values (or Nothing) are accepted, because Save writes the whole dictionary
    ''' with BinaryFormatter. The check looks at the value's own type only. An existing key is
    ''' overwritten.
    ''' </summary>
    Public Sub SaveSetting(ByVal key As String, ByVal val As Object, Optional ByVal blnChangeEvent As Boolean = False)
        If val Is Nothing OrElse val.GetType.IsSerializable Then
            If Data.ContainsKey(key) Then
                Data.Item(key) = val
            Else
                Data.Add(key, val)
            End If
            If blnChangeEvent Then OnSettingsChanged(New ItemEventArgs(Me.Data))
        Else : Throw New Exception("Specified object is not serializable")
        End If
    End Sub
    ''' <summary>
    ''' A missing key gives objDefault. A stored value that cannot be converted to T throws inside
    ''' the Try and also gives objDefault.
    ''' </summary>
    Public Function LoadSetting(Of T)(ByVal key As String, ByVal objDefault As T) As T
        Dim obj As Object = Nothing
        If Exists(key) Then obj = Data.Item(key) Else Return objDefault
        Try
            Return obj
        Catch Ex As Exception
            Return objDefault
        End Try
    End Function

    ''' <summary>
    ''' A missing file leaves Data unchanged, as does a file holding anything other than a
    ''' string-to-object dictionary. Serialization errors reach the caller, and the stream is closed
    ''' either way.
    ''' </summary>
    Public Sub Load(ByVal strFileName As String)
        If File.Exists(strFileName) Then
            Dim fs As FileStream = New FileStream(strFileName, FileMode.Open)
            Dim formatter As New BinaryFormatter

            Try
                Dim obj As Object = formatter.Deserialize(fs)
                If TypeOf obj Is Dictionary(Of String, Object) Then Data = DirectCast(obj, Dictionary(Of String, Object))
            Catch ex As Runtime.Serialization.SerializationException
                Throw 'caller deals with RuntimeException
            Finally : fs.Close()
            End Try
        End If
    End Sub
    Public Sub Save(ByVal strFileName As String)

        ' FileMode.Create overwrites any existing file.
        Dim fs As FileStream = New FileStream(strFileName, FileMode.Create)
        Dim formatter As BinaryFormatter = New BinaryFormatter

        Try
            formatter.Serialize(fs, Data)
        Catch ex As Runtime.Serialization.SerializationException
            Throw 'caller deals with RuntimeException
        Finally : fs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The event args carry the live Data dictionary, not a copy.
    ''' </summary>
    Protected Overridable Sub OnSettingsChanged(e As ItemEventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    ''' <summary>
    ''' A control whose Tag is the Boolean False is skipped together with all of its children. Types
    ''' are matched by exact type name, so subclasses other than ctrlListViewExtended are not
    ''' handled.
    ''' </summary>
    Private Sub ControlRec(ByVal frmName As String, ByVal obj As Control, ByVal blnSave As Boolean)
        For Each itmCtrl As Control In obj.Controls
            Dim blnIgnoreControl As Boolean = False
            If itmCtrl.Tag IsNot Nothing AndAlso TypeOf itmCtrl.Tag Is Boolean AndAlso Not CType(itmCtrl.Tag, Boolean) Then blnIgnoreControl = True
            If Not blnIgnoreControl Then
                Select Case itmCtrl.GetType.Name
                    Case GetType(SplitContainer).Name
                        Dim strKey As String = frmName & "." & itmCtrl.Name & ".splitterdistance"
                        If blnSave Then
                            Me.SaveSetting(strKey, CType(itmCtrl, SplitContainer).SplitterDistance)
                        Else : Dim ctrl As SplitContainer = CType(itmCtrl, SplitContainer)
                            If Me.Exists(strKey) Then
                                Dim intD As Integer = Me.LoadSetting(Of Integer)(strKey, 0)
                                Try
                                    ' A fixed splitter keeps its layout; distances the control
                                    ' rejects, for example one out of range after a resize, are
                                    ' ignored.
                                    If ctrl.IsSplitterFixed = False Then ctrl.SplitterDistance = intD
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Case GetType(ListView).Name, GetType(ctrlListViewExtended).Name
                        With CType(itmCtrl, ListView)
                            .BeginUpdate()
                            For Each itmCols As ColumnHeader In .Columns
                                ' Column widths are keyed by header text, so renaming a header
                                ' loses its width and headers with the same text share one key.
                                Dim strKey As String = frmName & "." & itmCtrl.Name & ".columns." & itmCols.Text
                                If blnSave Then
                                    Me.SaveSetting(strKey, itmCols.Width)
                                Else
                                    If Me.Exists(strKey) Then
                                        itmCols.Width = Me.LoadSetting(Of Integer)(strKey, 0)
                                    End If
                                End If
                            Next
                            .EndUpdate()
                        End With
                    Case GetType(TabControl).Name
                        With CType(itmCtrl, TabControl)
                            Dim strKey As String = frmName & "." & itmCtrl.Name & ".selectedindex"
                            If blnSave Then
                                Me.SaveSetting(strKey, .SelectedIndex)
                                ' Selecting each page in turn and then putting back the index just
                                ' saved leaves the control on the tab it started on.
                                Dim itmTab As TabPage
                                For Each itmTab In .TabPages
                                    .SelectedTab = itmTab
                                Next
                                If Me.Exists(strKey) Then
                                    .SelectedIndex = Me.LoadSetting(Of Integer)(strKey, 0)
                                End If
                            Else
                                Dim itmTab As TabPage
                                For Each itmTab In .TabPages
                                    .SelectedTab = itmTab
                                Next
                                If Me.Exists(strKey) Then
                                    .SelectedIndex = Me.LoadSetting(Of Integer)(strKey, 0)
                                Else
                                    ' With nothing saved, the first tab is shown after all pages
                                    ' have been cycled.
                                    .SelectedIndex = 0
                                End If
                            End If
                        End With
                End Select

                ' The prefix grows with the parent's name, not the child's. Example: key "Main" on
                ' form "frmMain" gives children of panel "pnl" the prefix "Main.frmMain", and a
                ' splitter "sc" inside the panel is stored as "Main.frmMain.sc.splitterdistance".
                ' Nested forms are not entered.
                If Not TypeOf itmCtrl Is Form Then ControlRec(frmName & "." & obj.Name, itmCtrl, blnSave)
            End If
        Next
    End Sub

    Private Function Exists(ByVal key As String) As Boolean
        If Me.Data.ContainsKey(key) Then Return True Else Return False
    End Function

    Public Class ItemEventArgs
        Inherits EventArgs

        Private _objData As Dictionary(Of String, Object)
        Public Property objData As Dictionary(Of String, Object)
            Get
                Return _objData
            End Get
            Set(value As Dictionary(Of String, Object))
                _objData = value
            End Set
        End Property

        Sub New(ByVal _objData As Dictionary(Of String, Object))
            Me.objData = _objData
        End Sub
    End Class
End Class
