' Keeps a deduplicated list of error, warning and plain messages in Data and shows them in a
' ListView, with one filter button and counter label per type. It can also export the whole list
' to a text or CSV file. AddItem is the entry point for new messages: it moves to the UI thread,
' runs Initialize once, and appends a row when IncrementCounters allows it. DrawList rebuilds
' every row and counter from Data. The counters, Data and blnInitializing are shared by AddItem,
' DrawList, Clear and the toolbar handlers. Double-clicking a row raises ItemDoubleClicked with
' the Item that is stored in the row's Tag.
Imports System.ComponentModel
Imports System.IO
Imports System.Globalization

Public Class ctrlMessageList

    ''' <summary>
    ''' Raised only from lv_DoubleClick, and only when the first selected row's Tag holds an Item.
    ''' </summary>
    Public Event ItemDoubleClicked As EventHandler(Of ItemEventArgs)
    Public Class ItemEventArgs : Inherits EventArgs
        ''' <summary>
        ''' The selected ListViewItem
        ''' </summary>
        Public Property lv As ListViewItem
        ''' <summary>
        ''' The selected object
        ''' </summary>
        Public Property obj As Item
        Public Sub New(_lv As ListViewItem, _obj As Item)
            lv = _lv
            obj = _obj
        End Sub
    End Class

    ''' <summary>
    ''' ToListItem and ConstructOutput each turn these values into their own label, so a new value
    ''' needs a case in both of them and in IncrementCounters.
    ''' </summary>
    Public Enum ItemType As Byte
        typError = 0
        typWarning = 1
        typMessage = 2
    End Enum
    ''' <summary>
    ''' One message. Two Items count as equal only when they have the same type, the same two
    ''' strings, and the very same item object; Data.Contains relies on this to drop duplicates.
    ''' </summary>
    <Serializable>
    Public Class Item : Implements IEquatable(Of Item)

        ''' <summary>
        ''' The type of the message
        ''' </summary>
        Public typ As ItemType
        ''' <summary>
        ''' A description for the message
        ''' </summary>
        Public strDescription As String
        ''' <summary>
        ''' Optional object
        ''' </summary>
        Public item As Object
        ''' <summary>
        ''' Description of item
        ''' </summary>
        Public itemString As String

        Public Sub New(_typ As ItemType, _strDescription As String, _item As Object, _itemString As String)
            typ = _typ
            strDescription = _strDescription
            item = _item
            itemString = _itemString
        End Sub

        ''' <summary>
        ''' The category strings match the image keys that Initialize registers. The first sub item
        ''' is blank, and the description and item string fill the next two columns.
        ''' </summary>
        Public Function ToListItem(objFont As Font) As ListViewItem
            Dim subItems As New List(Of ctrlListViewExtended.SubItem)
            Dim strCategory As String = ""
            Select Case typ
                Case ItemType.typError : strCategory = "ERROR"
                Case ItemType.typWarning : strCategory = "WARNING"
                Case ItemType.typMessage : strCategory = "MESSAGE"
            End Select
            subItems.Add(New ctrlListViewExtended.SubItem("", Nothing))
            subItems.Add(New ctrlListViewExtended.SubItem(strDescription, strDescription))
            subItems.Add(New ctrlListViewExtended.SubItem(itemString, itemString))
            Dim ret As ListViewItem = New ctrlListViewExtended.Item(strCategory, subItems).ToItem(objFont)
            ' The row keeps a reference back to its Item so that lv_DoubleClick can recover the
            ' Item from the selected row.
            ret.Tag = Me
            Return ret
        End Function

        ''' <summary>
        ''' item is compared by reference, so two messages with the same text but different attached
        ''' objects are both kept in Data.
        ''' </summary>
        Public Overloads Function Equals(other As Item) As Boolean Implements IEquatable(Of Item).Equals
            If typ = other.typ AndAlso
                strDescription = other.strDescription AndAlso
                itemString = other.itemString AndAlso
                item Is other.item Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Has the same signature as AddItem, so Invoke can call AddItem again on the UI thread with
    ''' the same arguments.
    ''' </summary>
    Private Delegate Sub AddItemCallback(ByVal typ As ItemType, ByVal strDescription As String, ByVal item As Object, ByVal itemString As String)

    ''' <summary>
    ''' Maximum number of items to show
    ''' </summary>
    Public Property MAX_ITEMS As Integer = 500
    ''' <summary>
    ''' Each counter counts every item of its type seen since the last reset, including items hidden
    ''' by a filter button or by the MAX_ITEMS cap.
    ''' </summary>
    Private intErrors As Integer = 0
    Private intWarnings As Integer = 0
    Private intMessages As Integer = 0
    ''' <summary>
    ''' Prevent recursion
    ''' </summary>
    Private blnInitializing As Boolean = True
    ''' <summary>
    ''' All the data
    ''' </summary>
    Public Data As New List(Of Item)

    ''' <summary>
    ''' Registers the three icons under the keys that ToListItem uses as categories, then assigns
    ''' them to the ListView, the toolbar and the filter buttons.
    ''' </summary>
    Public Sub Initialize()

        ' Load the ImageList with the system icons.
        il.Images.Add("ERROR", ResizeIcon(SystemIcons.Error, SystemInformation.SmallIconSize))
        il.Images.Add("WARNING", ResizeIcon(SystemIcons.Warning, SystemInformation.SmallIconSize))
        il.Images.Add("MESSAGE", ResizeIcon(SystemIcons.Information, SystemInformation.SmallIconSize))
        ' Set the ToolStrip default ImageList.
        tool.ImageList = il
        lv.SmallImageList = il
        toolErrors.Image = tool.ImageList.Images("ERROR")
        toolWarnings.Image = tool.ImageList.Images("WARNING")
        toolMessages.Image = tool.ImageList.Images("MESSAGE")

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

        ' Cleared last, so filter changes made during setup do not start a redraw against an
        ' unfinished ImageList.
        blnInitializing = False

    End Sub

    ''' <summary>
    ''' Add an item to the list
    ''' </summary>
    Public Sub AddItem(ByVal typ As ItemType, ByVal strDescription As String, Optional ByVal item As Object = Nothing, Optional ByVal itemString As String = "")

        ' Any action that updates the UI (thread UI) should use the InvokeRequired of the Control and check if it returns True.
        ' When true Invoke the reference to the current function that exists in another thread and return after the Invoke.
        ' Otherwise continue the action that updates the UI. 
        If Me.InvokeRequired Then
            Dim myInvoke As New AddItemCallback(AddressOf AddItem)
            ' Invoke waits until the UI thread has run the call. The Return stops this thread from
            ' touching the controls as well.
            Me.Invoke(myInvoke, New Object() {typ, strDescription, item, itemString})
            Return
        End If

        If blnInitializing Then Me.Initialize()

        Dim newItem As New Item(typ, strDescription, item, itemString)

        ' Contains scans the whole list through Item.Equals. A duplicate changes nothing except
        ' the toolClear state.
        If Not Data.Contains(newItem) Then

            Data.Add(newItem)

            ' The counter goes up even when no row is added. For example, with MAX_ITEMS at 500,
            ' the 501st error sets intErrors to 501 and adds no row, and the label then reads "501
            ' Errors (500 shown)".
            If Me.IncrementCounters(newItem) Then lv.Items.Add(newItem.ToListItem(lv.Font))

            '*Format the tool label.
            ''Since there are a maximum limit of records being displayed, display that this is being truncated. 
            ''Otherwise, simply show the # of items found.
            If intErrors > MAX_ITEMS Then
                toolErrors.Text = intErrors & " Errors (" & MAX_ITEMS & " shown)"
            Else
                toolErrors.Text = intErrors & " Errors"
            End If
            If intWarnings > MAX_ITEMS Then
                toolWarnings.Text = intWarnings & " Warnings (" & MAX_ITEMS & " shown)"
            Else
                toolWarnings.Text = intWarnings & " Warnings"
            End If
            If intMessages > MAX_ITEMS Then
                toolMessages.Text = intMessages & " Messages (" & MAX_ITEMS & " shown)"
            Else
                toolMessages.Text = intMessages & " Messages"
            End If

        End If

        ' Runs for duplicates too, so the Clear button reflects Data after every call.
        toolClear.Enabled = Data.Count > 0

    End Sub
    ''' <summary>
    ''' Display the items once more
    ''' </summary>
    Public Sub DrawList()

        If blnInitializing Then Me.Initialize()

        ' BeginUpdate and a single AddRange stop the ListView from repainting once per row during
        ' the rebuild.
        lv.BeginUpdate()
        lv.Items.Clear()

        ' The counters must be zeroed because IncrementCounters recounts every item in Data below.
        intErrors = 0 : intWarnings = 0 : intMessages = 0

        Dim list As New List(Of ListViewItem)

        For Each item In Data
            ' Rows are kept in Data order, so for each type only the first MAX_ITEMS items that
            ' pass its filter are shown.
            If Me.IncrementCounters(item) Then list.Add(item.ToListItem(lv.Font))
        Next
        lv.Items.AddRange(list.ToArray)

        lv.EndUpdate()

        toolClear.Enabled = Data.Count > 0

        '*Format the tool label.
        ''Since there are a maximum limit of records being displayed, display that this is being truncated. 
        ''Otherwise, simply show the # of items found.
        If intErrors > MAX_ITEMS Then
            toolErrors.Text = intErrors & " Errors (" & MAX_ITEMS & " shown)"
        Else
            toolErrors.Text = intErrors & " Errors"
        End If
        If intWarnings > MAX_ITEMS Then
            toolWarnings.Text = intWarnings & " Warnings (" & MAX_ITEMS & " shown)"
        Else
            toolWarnings.Text = intWarnings & " Warnings"
        End If
        If intMessages > MAX_ITEMS Then
            toolMessages.Text = intMessages & " Messages (" & MAX_ITEMS & " shown)"
        Else
            toolMessages.Text = intMessages & " Messages"
        End If

    End Sub
    ''' <summary>
    ''' Clear all records
    ''' </summary>
    Public Sub Clear()
        ' Sets the labels directly instead of calling DrawList, because there is nothing left to
        ' count.
        intErrors = 0 : intWarnings = 0 : intMessages = 0
        toolErrors.Text = intErrors & " Errors"
        toolWarnings.Text = intWarnings & " Warnings"
        toolMessages.Text = intMessages & " Messages"
        Data.Clear()
        lv.Items.Clear()
    End Sub
    ''' <summary>
    ''' Raise the Double Click Event
    ''' </summary>
    Protected Overridable Sub OnItemDoubleClicked(e As ItemEventArgs)
        RaiseEvent ItemDoubleClicked(Me, e)
    End Sub

    ''' <summary>
    ''' Returns whether the item's row should be shown. It always counts the item first, and returns
    ''' False once its type is over MAX_ITEMS or that type's filter button is unchecked. A typ
    ''' outside the three cases is not counted and returns True.
    ''' </summary>
    Private Function IncrementCounters(ByVal obj As Item) As Boolean
        Dim blnOkay As Boolean = True

        Select Case obj.typ
            Case ItemType.typError : intErrors += 1 : If intErrors > MAX_ITEMS OrElse Not toolErrors.Checked Then blnOkay = False
            Case ItemType.typMessage : intMessages += 1 : If intMessages > MAX_ITEMS OrElse Not toolMessages.Checked Then blnOkay = False
            Case ItemType.typWarning : intWarnings += 1 : If intWarnings > MAX_ITEMS OrElse Not toolWarnings.Checked Then blnOkay = False
        End Select

        Return blnOkay
    End Function
    ''' <summary>
    ''' Resize the icon
    ''' </summary>
    Private Function ResizeIcon(ByVal icon As Icon, ByVal iconSize As Size) As Bitmap

        ' Create an empty Bitmap image.
        Dim bmpIcon As New Bitmap(iconSize.Width, iconSize.Height)

        ' Create Graphics from image.
        Using grfxIcon As Graphics = Graphics.FromImage(bmpIcon)

            ' Set a interpolation mode of image.
            grfxIcon.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

            ' Draw icon to Bitmap image.
            grfxIcon.DrawIcon(icon, New Rectangle(Point.Empty, iconSize))

        End Using

        Return bmpIcon

    End Function
    ''' <summary>
    ''' Any filter has changed, redraw the list
    ''' </summary>
    Private Sub tool_CheckedChanged(sender As Object, e As System.EventArgs) Handles toolErrors.CheckedChanged, toolWarnings.CheckedChanged, toolMessages.CheckedChanged
        ' Any filter toggle rebuilds every row, because rows hidden earlier were never created.
        If Not blnInitializing Then Me.DrawList()
    End Sub

    ''' <summary>
    ''' Builds one line per item in Data, visible or not, optionally with a header line first. The
    ''' type labels are written unquoted; both strings go through QuoteField.
    ''' </summary>
    Private Function ConstructOutput(blnShowHeading As Boolean, delimiter As String) As List(Of String)
        Dim OutList As New List(Of String)
        If blnShowHeading Then
            Dim header As New List(Of String)
            header.Add("Type")
            header.Add("Description")
            header.Add("Item")
            OutList.Add(Join(header.ToArray(), delimiter))
        End If
        For Each elem In Data
            Dim line As New List(Of String)
            Select Case elem.typ
                Case ItemType.typError : line.Add("Error")
                Case ItemType.typMessage : line.Add("Message")
                Case ItemType.typWarning : line.Add("Warning")
            End Select
            line.Add(QuoteField(elem.strDescription, delimiter))
            line.Add(QuoteField(elem.itemString, delimiter))
            OutList.Add(Join(line.ToArray(), delimiter))
        Next
        Return OutList
    End Function

    Private Shared Function QuoteField(value As String, delimiter As String) As String
        ' A missing string is written as an empty field.
        If value Is Nothing Then Return ""
        ' Fields are quoted if they contain the delimiter, a quote or a line break, and inner
        ' quotes are doubled. For example, with "," as the delimiter, a"b,c is written as
        ' "a""b,c".
        If value.Contains(delimiter) OrElse value.Contains("""") OrElse value.Contains(vbCr) OrElse value.Contains(vbLf) Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    Private Sub lv_DoubleClick(sender As Object, e As EventArgs) Handles lv.DoubleClick
        ' Only the first selected row is reported.
        If lv.SelectedItems.Count > 0 AndAlso TypeOf lv.SelectedItems(0).Tag Is Item Then
            Me.OnItemDoubleClicked(New ItemEventArgs(lv.SelectedItems(0), CType(lv.SelectedItems(0).Tag, Item)))
        End If
    End Sub

    Private Sub toolClear_Click(sender As Object, e As EventArgs) Handles toolClear.Click
        Data.Clear()
        ' DrawList then resets the counters and labels and empties the view to match the now empty
        ' Data.
        If blnInitializing = False Then DrawList()
    End Sub

    Private Sub toolExport_ButtonClick(sender As Object, e As EventArgs) Handles toolExport.ButtonClick
        ' Clicking the main part of the split button runs the text export.
        toolExport_Click(toolExportText, Nothing)
    End Sub
    Private Sub toolExport_Click(sender As Object, e As EventArgs) Handles toolExportText.Click, toolExportCSV.Click

        ' Chooses the format from the clicked menu item's Name.
        Select Case CType(sender, ToolStripMenuItem).Name
            Case toolExportText.Name
                ' Uses tab-separated lines with a header. Lines are joined with CRLF, and the file
                ' has no trailing line break.
                Dim outList = Me.ConstructOutput(True, vbTab)
                Dim outFile = FileOperations.FileOperations.ConstructOutputFileName("Message Output", "txt", True, Nothing)
                Using outStream As New StreamWriter(outFile.FullName)
                    outStream.Write(Join(outList.ToArray, vbCrLf))
                End Using
                ' The file is only opened afterwards when the control sits on a frmDock.
                If Me.ParentForm IsNot Nothing AndAlso TypeOf Me.ParentForm Is frmDock Then
                    Main.OpenLink(Me.ParentForm, outFile.FullName)
                End If
            Case toolExportCSV.Name
                ' The delimiter is the current culture's list separator, so the CSV layout depends
                ' on the user's regional settings.
                Dim outList = Me.ConstructOutput(True, CultureInfo.CurrentCulture.TextInfo.ListSeparator)
                Dim outFile = FileOperations.FileOperations.ConstructOutputFileName("Message Output", "csv", True, Nothing)
                Using outStream As New StreamWriter(outFile.FullName)
                    outStream.Write(Join(outList.ToArray, vbCrLf))
                End Using
                If Me.ParentForm IsNot Nothing AndAlso TypeOf Me.ParentForm Is frmDock Then
                    Main.OpenLink(Me.ParentForm, outFile.FullName)
                End If
        End Select

    End Sub

End Class
