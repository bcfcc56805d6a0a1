''' <summary>
''' Result of the worker thread, handed back to the GUI thread when the work is done
''' </summary>
Public Class GetServiceResult
    'Set when any step of the work failed; ErrorMessage then says which
    Public Property ErrorEncountered As Boolean
    Public Property ErrorMessage As String

    'Root node of the finished tree, only set when the work succeeded
    Public Property ServiceTreeNode As TreeNode
End Class
