''' <summary>
''' Holds client-wide settings as constants and shared fields: the API and long-poll version
''' numbers, the deployment type, an image file-dialog filter pattern, and the shared flags
''' BassFxEnable, IsCacheApi and IsCacheLongPool. RecordGetDeviceCount and IsDebug are read-only
''' properties that return the fixed values 0 and False.
''' </summary>
Class MicroVKConst
    Friend Const ApiVersion As String = "5.80"
    Friend Const LpVersion As Integer = 3
    Public Const UseApplicationInstanceMonitor As Boolean = True
    Friend Const ServiceAccessToken As String = "YOUR_SERVICE_ACCESS_TOKEN"
    Public Const DeploymentType As DeploymentManager.DeploymentTypes = DeploymentManager.DeploymentTypes.ClickOnce

    '==============================================================================================================================

    Public Shared BassFxEnable As Boolean = False

    Public Shared IsCacheApi As Boolean = False
    Public Shared IsCacheLongPool As Boolean = False

    Public Const ImgFilters = "|*.jpeg;*.jpg;*.jpeg;*.jpe;*.png;*.gif;*.bmp"

    Private Shared _deviceCount As Integer = -1

    Public Shared ReadOnly Property RecordGetDeviceCount As Integer
        Get
            Return 0
        End Get
    End Property
    Public Const MyUserId As Integer = 64974451
    Public Shared ReadOnly Property IsDebug As Boolean
        Get
            Return False
        End Get
    End Property
End Class
