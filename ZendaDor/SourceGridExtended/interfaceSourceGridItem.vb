' Contract for items that turn themselves into a SourceGrid cell.
Imports SourceGrid

Namespace SourceGridExtended
Public Interface interfaceSourceGridItem
    Function ToCell() As SourceGrid.Cells.ICell
End Interface
End Namespace
