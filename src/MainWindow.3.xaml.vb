Imports System
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports System.Xml.Serialization

Partial Public Class MainWindow
    Inherits System.Windows.Window

End Class
