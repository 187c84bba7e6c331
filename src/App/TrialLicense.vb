' Holds the trial license's shared state in module fields that are filled once, when the module is
' first used. ReadLicense gets a fixed product string, and CreateUserRecord and CreateDisplayStyle
' each get the current Windows user name. The three private structures group registry, display and
' license values into plain records.
Option Strict On
Option Explicit On
Imports System
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms

Partial Friend Module TrialLicense

    Private valueText As String
    Private keyText As String
    ''' <summary>
    ''' Module field initializers run in declaration order, so this read happens before userRecord
    ''' and userStyle are built.
    ''' </summary>
    Private productRecord As LicenseRecord = ReadLicense("DrareRen.ControlsTrial")
    Private statusText As String = ""
    ''' <summary>
    ''' Month(Now) is both multiplied and divided, so it cancels and yields the same character every
    ''' month.
    ''' </summary>
    Private zeroChar As String = Chr(CInt(48 * Month(Now) / Month(Now)))
    Private registryKeyName As String = "WinNTUpdates"
    Private userRecord As LicenseRecord = CreateUserRecord(SystemInformation.UserName)
    ''' <summary>
    ''' Four times the arctangent of 1 gives pi as a Double.
    ''' </summary>
    Private Pi As Double = 4 * Math.Atan(1)
    Private userStyle As DisplayStyle = CreateDisplayStyle(SystemInformation.UserName)

    Private Structure RegistryState
        Public Key As RegistryKey
        Public TextColor As System.Drawing.Color
        Public FillColor As System.Drawing.Color
        Public IsLocked As Boolean
        Public Height As Integer
        Public Margin As Integer
        Public IsOpen As Boolean
    End Structure

    Private Structure DisplayStyle
        Public Level As Integer
        Public BorderColor As System.Drawing.Color
        Public BackColor As System.Drawing.Color
        Public IsEnabled As Boolean
        Public Radius As Integer
        Public Spacing As Integer
        Public IsVisible As Boolean
        ''' <summary>
        ''' Sets only Level, and every other field keeps its default of zero, False or Color.Empty.
        ''' </summary>
        Public Sub New(ByVal String1 As Integer)
            Level = String1
        End Sub
    End Structure

    Private Structure LicenseRecord
        Public OwnerName As String
        Public AccentColor As System.Drawing.Color
        Public HighlightColor As System.Drawing.Color
        Public IsActive As Boolean
        Public UsageCount As Integer
        Public Limit As Integer
        Public IsExpired As Boolean
        ''' <summary>
        ''' Sets only OwnerName, so UsageCount and Limit start at zero and both flags start False.
        ''' </summary>
        Public Sub New(ByVal String1 As String)
            OwnerName = String1
        End Sub
    End Structure

End Module
