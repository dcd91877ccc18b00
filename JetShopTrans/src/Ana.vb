' Declares the designer side of the `Ana` window as a partial Windows Forms class. It holds the
' controls (tab pages, text boxes, link labels, buttons, a grid, a timer and a progress bar), four
' public fields and a thread object bound to the `Servis` method. The constructor only calls
' `InitializeComponent`. `Dispose` releases the component container before handing off to the base
' form.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Ana
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' `WithEvents` lets methods declared with `Handles` on these fields receive their events.
    ''' Assigning a new control to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Kapat As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Kaydet As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents EPW As System.Windows.Forms.TextBox
    Friend WithEvents EDB As System.Windows.Forms.TextBox
    Friend WithEvents EUN As System.Windows.Forms.TextBox
    Friend WithEvents EIP As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel8 As System.Windows.Forms.LinkLabel
    Friend WithEvents WPW As System.Windows.Forms.TextBox
    Friend WithEvents WDB As System.Windows.Forms.TextBox
    Friend WithEvents WUN As System.Windows.Forms.TextBox
    Friend WithEvents WIP As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents ServisBD As System.Windows.Forms.Button
    Friend WithEvents ESN As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel9 As System.Windows.Forms.LinkLabel
    Friend WithEvents Tetik_Olustur As System.Windows.Forms.Button
    Friend WithEvents SNQ As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel10 As System.Windows.Forms.LinkLabel
    Friend WithEvents DGV1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Tetik_Sil As System.Windows.Forms.Button
    Friend WithEvents Label1x As System.Windows.Forms.Label
    Friend WithEvents Log_Bul As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Tablo_Olustur As System.Windows.Forms.Button
    Friend WithEvents Log_Sil As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Senkron_Full_Aktar As System.Windows.Forms.Button
    Friend WithEvents LinkLabel11 As System.Windows.Forms.LinkLabel
    Friend WithEvents ESID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' `WSQL` and `ESQL` start as empty strings, and `SENK` and `STATU` start at zero. They are
    ''' `Public`, so other code can read and change them directly.
    ''' </summary>
    Public WSQL As String = ""
    Public ESQL As String = ""
    Public SENK As Integer = 0
    Public STATU As Long = 0

    ''' <summary>
    ''' A new thread object is built as each `Ana` instance is created, before the constructor body
    ''' runs. It targets `Servis` but is not started here. A `Thread` can be started only once, so
    ''' calling `Start` a second time on this same object throws `ThreadStateException`.
    ''' </summary>
    Dim T1 As New Threading.Thread(AddressOf Servis)

    ''' <summary>
    ''' The field initializers above have already run when `InitializeComponent` is called here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' `Finally` guarantees the base form's `Dispose` still runs if disposing the container
        ' throws.
        Try
            ' When `disposing` is False the call comes from finalization, so managed components
            ' are left alone. The `Nothing` check covers a form that never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
