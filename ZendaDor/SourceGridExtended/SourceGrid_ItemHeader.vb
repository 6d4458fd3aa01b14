' Turns SourceGrid header cells and ordinary cells into serializable snapshots and rebuilds cells
' from them. Each constructor keeps Value and Tag only when their runtime types are serializable.
' It keeps a GDITextView view only as its StringFormatFlags, stored as an Integer, and drops any
' other view. ToCell builds a new Header or Cell from the stored value and clones the tag when it
' is ICloneable. It then recreates a GDITextView that carries only those format flags.
Imports System.Drawing
Imports System.Windows.Forms
Imports SourceGrid.Cells
Imports SourceGrid.Cells.Views


Namespace SourceGridExtended

    <Serializable()> Public Class SourceGridItemHeader
        Implements interfaceSourceGridItem



#Region " Campi "

        ''' <summary>
        ''' Either Nothing or a value whose type is serializable, so serializing this object never
        ''' fails on the value.
        ''' </summary>
        Private Value As Object
        Private Tag As Object
        ''' <summary>
        ''' Either Nothing or a boxed Integer holding GDITextView format flags; no other view
        ''' property survives the snapshot.
        ''' </summary>
        Private View As Object

#End Region


#Region " Costruttori "

        Public Sub New(ByVal obj As SourceGrid.Cells.Header)
            If obj.Value IsNot Nothing AndAlso obj.Value.GetType().IsSerializable Then
                Value = obj.Value
            Else
                Value = Nothing
            End If

            If obj.Tag IsNot Nothing AndAlso obj.Tag.GetType().IsSerializable Then
                Tag = obj.Tag
            Else
                Tag = Nothing
            End If

            ' A view of any other type is discarded, so the rebuilt cell keeps whatever default
            ' view the new Header gets.
            If obj.View IsNot Nothing AndAlso TypeOf obj.View Is GDITextView Then
                ' Converting the enum to Integer keeps a plain primitive in the field instead of
                ' the view object.
                View = CInt(CType(obj.View, GDITextView).FormatFlags)
            Else
                View = Nothing
            End If
        End Sub

#End Region


#Region " Metodi "

        Public Function ToCell() As ICell Implements interfaceSourceGridItem.ToCell
            Dim result As New SourceGrid.Cells.Header(Value)
            ' This repeats the constructor's check, so Tag reaches the new cell only when it is
            ' non-null and serializable.
            If Tag IsNot Nothing AndAlso Tag.GetType().IsSerializable Then
                If TypeOf Tag Is System.ICloneable Then
                    ' Cloning gives each rebuilt cell its own tag, so cells rebuilt from one
                    ' snapshot don't share it; a tag that is not ICloneable is shared by
                    ' reference.
                    result.Tag = CType(Tag, ICloneable).Clone()
                Else
                    result.Tag = Tag
                End If
            End If

            Dim view_ As IView = ConstructView(View)
            ' When no view was stored, the cell's own default view is left untouched.
            If view_ IsNot Nothing Then
                result.View = view_
            End If
            Return result
        End Function

        Private Function ConstructView(ByVal obj As Object) As IView
            If obj Is Nothing Then
                Return Nothing
            ElseIf TypeOf obj Is Integer Then
                Dim format As Integer = CInt(obj)
                Dim result As New GDITextView()
                result.FormatFlags = CType(format, StringFormatFlags)
                Return result
            Else
                Return Nothing
            End If
        End Function

#End Region


    End Class


    ''' <summary>
    ''' Mirrors SourceGridItemHeader for ordinary cells, so a change to one class's snapshot rules
    ''' should be made in the other too.
    ''' </summary>
    <Serializable()> Public Class SourceGridItemCell
        Implements interfaceSourceGridItem

#Region " Campi "

        Private Value As Object
        Private Tag As Object
        Private View As Object

#End Region


#Region " Costruttori "

        Public Sub New(ByVal obj As SourceGrid.Cells.Cell)
            If obj.Value IsNot Nothing AndAlso obj.Value.GetType().IsSerializable Then
                Value = obj.Value
            Else
                Value = Nothing
            End If

            If obj.Tag IsNot Nothing AndAlso obj.Tag.GetType().IsSerializable Then
                Tag = obj.Tag
            Else
                Tag = Nothing
            End If

            If obj.View IsNot Nothing AndAlso TypeOf obj.View Is GDITextView Then
                View = CInt(CType(obj.View, GDITextView).FormatFlags)
            Else
                View = Nothing
            End If
        End Sub

#End Region


#Region " Metodi "

        Public Function ToCell() As ICell Implements interfaceSourceGridItem.ToCell
            ' The stored value may be Nothing if the original value was not serializable, giving
            ' an empty cell.
            Dim result As New SourceGrid.Cells.Cell(Value)
            If Tag IsNot Nothing AndAlso Tag.GetType().IsSerializable Then
                If TypeOf Tag Is System.ICloneable Then
                    result.Tag = CType(Tag, ICloneable).Clone()
                Else
                    result.Tag = Tag
                End If
            End If

            Dim view_ As IView = ConstructView(View)
            If view_ IsNot Nothing Then
                result.View = view_
            End If
            Return result
        End Function

        ''' <summary>
        ''' Identical to the header version: Nothing or a non-Integer gives no view, and an Integer
        ''' gives a GDITextView with those flags.
        ''' </summary>
        Private Function ConstructView(ByVal obj As Object) As IView
            If obj Is Nothing Then
                Return Nothing
            ElseIf TypeOf obj Is Integer Then
                Dim format As Integer = CInt(obj)
                Dim result As New GDITextView()
                result.FormatFlags = CType(format, StringFormatFlags)
                Return result
            Else
                Return Nothing
            End If
        End Function

#End Region


    End Class

End Namespace
