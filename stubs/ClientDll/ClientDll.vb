' Stand-in for the vendor's licence client (ClientDll), which talks to a dongle and to the licence
' management tool and cannot be had here. It holds only the members that Program calls and always
' refuses: no key, file, setting or date passes it.
Namespace ClientDll
    Public Class ScnpHaspCode
        ''' <summary>Never set: the option names are not registered with a licence manager.</summary>
        Public Shared ReadOnly Property ScnpFlag As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>2: the licence management tool is not installed.</summary>
        Public Shared Function ScnpHaspCodeSetAppInfo(ByVal appId As Integer, ByVal appName As String, ByVal major As Integer, ByVal minor As Integer, ByVal build As Integer, ByVal demo As Boolean, ByVal appPath As String, ByVal productName As String, ByVal hostName As String, ByVal showMessage As Boolean) As Integer
            Return 2
        End Function

        Public Shared Sub ScnpHaspCodeSetOptionName(ByVal optionId As Integer, ByVal optionName As String, ByVal kind As Integer)
        End Sub

        Public Shared Function ScnpHaspCodeGetLicense(ByVal release As Boolean) As Boolean
            Return False
        End Function

        Public Shared Function ScnpHaspCodeCheckOption(ByVal optionId As Integer, ByVal showMessage As Boolean) As Boolean
            Return False
        End Function
    End Class

    Public Class SCNP
        ''' <summary>-1: no licence was obtained.</summary>
        Public Shared Function GetLicenseRetCode() As Integer
            Return -1
        End Function

        Public Shared Sub scnpReleaceLIcense(ByVal showMessage As Boolean)
        End Sub
    End Class
End Namespace
