' Partial Windows Forms class whose constructor builds the controls through InitializeComponent
' and whose Dispose releases the component container before the base form.
Imports System.IO.File
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Data.OleDb


Partial Class Client
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on explicit disposal, not during finalization, and only
        ' when a container was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Dim username As String = ""

    Dim UpTables() As String = {"FR_M_EmpList", "FR_M_Group", "FR_M_TZone", "FR_M_DTime", "FR_M_Holiday", "FR_M_Message", "FR_M_Setting", "FR_M_Ring", "FR_M_McList"}

End Class
