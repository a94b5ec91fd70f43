Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits System.Windows.Window

#Region "GUI Components"

#End Region
End Class
