''' <summary>
''' Empty exception type, thrown by the converter whenever the parent's IsExec reads false.
''' </summary>
Public Class CancelException
    Inherits Exception

End Class
