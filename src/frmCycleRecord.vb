''' <summary>
''' Declares the form class and adds no members or handlers of its own.
''' </summary>
Public Class frmCycleRecord

End Class
