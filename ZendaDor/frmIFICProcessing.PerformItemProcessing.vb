' Runs one list view item through ProcessItem on a background task and stores the returned tag
' back on the item; on cancellation or failure it restores a copy of the tag taken before the run.
' Progress reports travel through a Progress object to the form's ProgressChanged handler. The
' form-level csPerformItemProcess lets other form code cancel the run while it is active. Once
' blnClose is set, results, status text and cleanup of the display are all skipped.
Option Explicit On
Imports System.Threading
Imports ZendaDor.Coordination
Imports System.Threading.Tasks
Imports ZendaDor.IFIC_Processing

Imports ZendaDor.DataGridViewHelper
Imports ZendaDor.ListViewHelper

Partial Public Class frmIFICProcessing
    Inherits frmDock

    Private Enum enumIFICOptions As Byte
        Minimal = 0
        Full = 1
        AsOptions = 2
    End Enum

    Private Async Function PerformItemProcessing(ByVal objItem As ListViewItem, ByVal objOptions As enumIFICOptions) As Task(Of Boolean)

        Dim objTaskProcess As System.Threading.Tasks.Task(Of ItemTag)
        Dim objProgress As Progress(Of ProgressEventArgs)
        Dim lngStart As Long
        Dim objTag As IFIC_Processing.ItemTag
        Dim objItemTag As IFIC_Processing.ItemTag

        lngStart = Now.Ticks
        ' Built on the UI thread, so ProgressChanged is raised back on the form's thread.
        objProgress = New Progress(Of ProgressEventArgs)
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged
        If objItem.Tag Is Nothing Then
            objItem.Tag = New IFIC_Processing.ItemTag
        End If
        ' Snapshot taken before processing, because ProcessItem receives the live tag in
        ' objItemTag and may alter it.
        objTag = DirectCast(objItem.Tag, ItemTag).Clone()
        objItemTag = DirectCast(objItem.Tag, ItemTag)
        csPerformItemProcess = New CancellationTokenSource
        ' One item in this run, so progress counters cover a single item.
        intTotalItemsInProcessing = 1
        intCurrentItemInProcessing = 0

        Try
            objTaskProcess = Task.Run(Function() As ItemTag
                                          Return ProcessItem(objItem, objItemTag, objOptions, objProgress, csPerformItemProcess.Token)
                                      End Function)
            Await objTaskProcess
            If Not blnClose Then
                objItem.Tag = objTaskProcess.Result
                UpdateListViewItem(objItem)
                ' Ticks are 100-nanosecond units, so a difference of 25,000,000 ticks shows as 2.5
                ' seconds.
                statusProgressLabel.Text = "Completed Item processing. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
            Return True
        Catch ex As OperationCanceledException
            If Not blnClose Then
                objItem.Tag = objTag
                statusProgressLabel.Text = "Item processing cancelled. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As Exception
            If Not blnClose Then
                objItem.Tag = objTag
                statusProgressLabel.Text = "Item processing failed, the following error occurred: " & ex.Message
            End If
        Finally
            ' Runs on every outcome, so the handler is detached and the cancellation source is
            ' released before the next run.
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged
            If csPerformItemProcess IsNot Nothing Then
                csPerformItemProcess.Dispose()
                csPerformItemProcess = Nothing
            End If
            If Not blnClose Then
                art23_13B.ClearCache()
                ap5.Tag = Nothing
                ap5.ClearCache()
                ap30_a1.ClearCache()
                ap30_a4.ClearCache()
                ap30a_a1.ClearCache()
                ap30a_a4.ClearCache()
                ap30b_a4.ClearCache()
                ap30b_66.ClearCache()
                ' Refreshes the detail panes only when this item is still the single selected
                ' item.
                If lv.SelectedItems.Count = 1 AndAlso lv.SelectedItems(0) Is objItem Then lv_SelectedIndexChanged(Nothing, Nothing)
                UpdateButtons()
                statusProgress.Visible = False
            End If
        End Try

    End Function

End Class
