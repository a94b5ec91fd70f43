Partial Public Class MainWindow
    Inherits System.Windows.Window

#Region "GUI Components"
    ''' <summary>
    ''' Loading the markup here calls Connect, so control fields exist afterwards.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        Dim resourceLocater As New System.Uri("/EPDGraphicLib;component/mainwindow.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

#End Region
End Class
