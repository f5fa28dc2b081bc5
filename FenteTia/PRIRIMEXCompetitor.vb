Public Class PRIRIMEXCompetitor
    Public FirstName As String = ""
    Public LastName As String = ""
    Public CarNumber As String = ""
    Public CarClass As String = ""
    ''' <summary>
    ''' Unlike the name and car fields, GUID has no initializer, so it stays Nothing until assigned.
    ''' </summary>
    Public GUID As String
    ''' <summary>
    ''' Each transponder number starts at UInt32.MaxValue, and each owner flag after it starts
    ''' False, until set.
    ''' </summary>
    Public MainTransponder As UInt32 = UInt32.MaxValue
    Public MainOwner As Boolean = False
    Public BackupTransponder As UInt32 = UInt32.MaxValue
    Public BackupOwner As Boolean = False
    Public RacelinkTransponder As UInt32 = UInt32.MaxValue
    Public RacelinkOwner As Boolean = False
End Class
