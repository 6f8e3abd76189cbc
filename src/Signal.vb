Imports WeOnlyDo.Client

Partial Public Class Signal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both prefixes lie in the 169.254 link-local range.
    ''' </summary>
    Dim baseRadioIP As String = "169.254.2."
    Dim baseTelIP As String = "169.254.1."
    Dim user As String = "admin"
    Dim pass As String = "YOUR_PASSWORD"

    Public telPrompt As String = ">"

    Dim RadioRunning As Boolean = False
    Dim TelRunning As Boolean = False

    Dim ledRed As Color = Color.Red
    Dim ledYellow As Color = Color.Yellow
    Dim ledGreen As Color = Color.Green
    Dim ledGray As Color = Color.Gray
    Dim ledDisabled As Color = Color.White

    ''' <summary>
    ''' VB array bounds are inclusive, so Radio(31) holds 32 entries, indexed 0 to 31.
    ''' </summary>
    Dim Radio(31) As RadioInfo

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so the base form is still disposed if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.Text = "Signal"
    End Sub

End Class
