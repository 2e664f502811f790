''' <summary>
''' Holds application-wide shared settings: a software type and an executable short name.
''' </summary>
Public Class ApplicationInfo


    Public Shared Type As AppUtil.SoftwareType = AppUtil.SoftwareType.Share
    Public Shared ExeShortName As String = ""


End Class
