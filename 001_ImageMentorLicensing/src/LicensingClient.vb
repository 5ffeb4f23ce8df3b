Imports System.Collections.Specialized

''' <summary>
''' The evaluation and registration check that a product starts behind. The evaluation runs from
''' the day the product first ran on this machine; only the licensing server's acceptance of a
''' key registers the copy, and a kept key is checked with the server again at each start.
''' </summary>
Public Class LicensingClient
    Implements IDisposable

    ' The server answers this to a key that it accepts.
    Private Const strAccepted As String = "REGISTERED"

    Private strProduct As String
    Private iEvalDays As Integer
    Private bIsRegistered As Boolean
    Private dtFirstRun As Date

    Public Sub New(ByVal strProductName As String, ByVal iEvaluationDays As Integer)
        Dim strKey As String

        strProduct = strProductName
        iEvalDays = iEvaluationDays

        ' The first-run date is kept per product, so the evaluation does not restart.
        If GetSetting(strProduct, "License", "FirstRun", "") = "" Then
            SaveSetting(strProduct, "License", "FirstRun", Format(Now, "yyyy-MM-dd"))
        End If
        dtFirstRun = CDate(GetSetting(strProduct, "License", "FirstRun"))

        strKey = GetSetting(strProduct, "License", "Key", "")
        If strKey <> "" Then bIsRegistered = CheckKey(strKey)
    End Sub

    Friend ReadOnly Property ProductName() As String
        Get
            Return strProduct
        End Get
    End Property

    Public ReadOnly Property IsRegistered() As Boolean
        Get
            Return bIsRegistered
        End Get
    End Property

    ''' <summary>An unregistered copy is an evaluation copy.</summary>
    Public ReadOnly Property IsEvalLicense() As Boolean
        Get
            Return Not bIsRegistered
        End Get
    End Property

    ''' <summary>The evaluation days less the days since the first run; 0 or less once over.</summary>
    Public ReadOnly Property EvalDaysRemaining() As Integer
        Get
            Return iEvalDays - DateDiff(DateInterval.Day, dtFirstRun, Now)
        End Get
    End Property

    Public Sub ShowLicenseDialog()
        Dim frm As New frmLicense(Me)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Sends the key to the licensing server; on its acceptance the key is kept and the copy is
    ''' registered. A refusal, an unreachable server or no setting leaves it unregistered.
    ''' </summary>
    Friend Function Register(ByVal strKey As String) As Boolean
        If CheckKey(strKey) Then
            SaveSetting(strProduct, "License", "Key", strKey)
            bIsRegistered = True
        End If
        Return bIsRegistered
    End Function

    ' The server's address is the appSettings key "LicenseServerUrl" of the program's .config.
    Private Function CheckKey(ByVal strKey As String) As Boolean
        Dim nvcRequest As New NameValueCollection
        Dim strAnswer As String

        nvcRequest.Add("product", strProduct)
        nvcRequest.Add("key", strKey)

        strAnswer = PostToSetting("LicenseServerUrl", nvcRequest)
        Return strAnswer IsNot Nothing AndAlso strAnswer.Trim() = strAccepted
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
