Imports System.IO
Imports System.Threading

Namespace Database

    ' Options > Browse starts the SNL updates as UpdateDatabase(progress, cancellation source, new file); these
    ' hand on to each class's Update, which builds the new file from the current one (objPath).

    Partial Public Class SNLPartB
        Public Function UpdateDatabase(objProgress As IProgress(Of UpdateDatabaseProgress), cs As CancellationTokenSource, objFile As FileInfo) As Task(Of Tuple(Of Integer, Integer))
            ' The ITU's reference file (Options: SNL Part-B location) is used when it is set and exists.
            Dim strReference As String = Options.Options.SNLPartBLocation
            Return Update(New FileInfo(If(strReference <> "", strReference, Path.Combine(PATH_USER.FullName, "snl-fin.mdb"))), objPath, objFile, objProgress, cs.Token)
        End Function
    End Class

    Partial Public Class SNLPartC
        Public Function UpdateDatabase(objProgress As IProgress(Of UpdateDatabaseProgress), cs As CancellationTokenSource, objFile As FileInfo) As Task(Of Integer)
            Return Update(objFile, objProgress, cs.Token)
        End Function
    End Class

    Partial Public Class SNLBringingIntoUse
        Public Function UpdateDatabase(objProgress As IProgress(Of UpdateDatabaseProgress), cs As CancellationTokenSource, objFile As FileInfo) As Task(Of Integer)
            Return Update(objFile, objProgress, cs.Token)
        End Function
    End Class

End Namespace
