Option Strict On
Option Explicit On


Partial Public Class [Global]
    Inherits System.Web.HttpApplication

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '注意: 以下过程是 Web 窗体设计器所必需的
    '它可以使用 Web 窗体设计器修改。  请不要使用代码编辑器修改它。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
