Namespace ArticleMarketingRobot
''' <summary>
''' The program's shared state, read and set by the screens and helper modules as appData, and the
''' shared lists that the modules fill and read.
''' </summary>
Module mod_AppData
    Public appData As New cls_AppData
    ''' <summary>Submission sites of each product (amr and bka).</summary>
    Public sites() As sites_type
    Public sites_bka() As sites_type
    ''' <summary>Thesaurus entries of the current lookup.</summary>
    Public thes() As thes_type
    Public synGroups() As syngroup_type
    ''' <summary>Per site type steps and error patterns, read from the settings text by mod_GetSteps.</summary>
    Public signupSteps() As steps_type
    Public loginSteps() As steps_type
    Public submitSteps() As steps_type
    Public confirmAttribs() As confirm_type
    Public signupErrors() As Errors_Struct
    Public confirmErrors() As Errors_Struct
    Public submitErrors() As String
    Public penNames() As String
End Module

Public Class cls_AppData
    ''' <summary>The program's folder with a trailing separator; the database file; the settings file.</summary>
    Public runPath As String = ""
    Public dbLoc As String = ""
    Public registration As String = ""
    Public debugLoc As String = ""
    Public MyDocs As String = ""
    Public programFiles As String = ""
    ''' <summary>The database runs on the hosted server instead of the local file.</summary>
    Public bHosted As Boolean
    Public sDBID As String = ""
    Public sDBName As String = ""
    Public sURL As String = ""
    Public sSerial As String = ""
    Public bkaSerial As String = ""
    Public hwaddy As String = ""
    Public sValidationDelimiter As String = ""
    Public AMR_trialTime As Long
    Public BKA_trialTime As Long
    Public trialLinks() As String
    Public AMR_sRawSites As String = ""
    Public BKA_sRawSites As String = ""
    Public bAllowPublicImport As Boolean
    Public bConvertToAscii As Boolean
    Public bConvertBoolean As Boolean
    Public bHideSplash As Boolean
    Public bRowIDAutoNumber As Boolean
    Public bOverRideQueueIP As Boolean
    Public bRetryTO As Boolean
    Public bStopSubmitting As Boolean
    Public bUseProxy As Boolean
    Public sProxies() As String
    Public currentDate As String = ""
    Public webErrors() As String = {}
    Public quickReason() As quickReason_type = {}
    Public country() As country_type
    ''' <summary>The article being edited, its editor box (1 title, 2 summary, 3 body, 4 resource) and its links.</summary>
    Public articleID As Long
    Public articleTxtEdit As Integer = 1
    Public CLIDs As CL_Struct
    ''' <summary>Thesaurus lookups.</summary>
    Public originalkeyword As String = ""
    Public contextualThes As Boolean
    Public localThes As Boolean
    Public offlineThes() As String
    Public offlineThesString As String = ""
    Public synGroupID As Integer
    ''' <summary>Writing-service credentials, sent in every API request.</summary>
    Public sIWriterUsername As String = ""
    Public sIWriterAPIKey As String = ""
    ''' <summary>Unlock code handed to every Chilkat.Http before use.</summary>
    Public unlockChilkatHTTP As String = ""
End Class

Public Structure sites_type
    Public idno As Integer
    Public url As String
    Public type As String
    Public pr As Integer
    Public bPublic As Boolean
End Structure

Public Structure thes_type
    Public keyword As String
    Public def As String
    Public related As Boolean
    Public recent As Boolean
End Structure

Public Structure syngroup_type
    Public idno As Integer
    Public syngroup As String
    Public bDelete As Boolean
    Public bEditted As Boolean
End Structure

Public Structure steps_type
    Public type As String
    Public command As String
    Public value As String
    Public dataIndex As String
End Structure

Public Structure confirm_type
    Public type As String
    Public lookFor As String
    Public until As String
    Public uname As String
    Public pword As String
End Structure

Public Structure Errors_Struct
    Public type As String
    Public code As String
End Structure

Public Structure quickReason_type
    Public sLookfor As String
    Public sResult As String
End Structure

Public Structure country_type
    Public country_code As String
    Public country_desc As String
End Structure

Public Structure cat_struct
    Public value As String
    Public desc As String
    Public parentDesc As String
End Structure

''' <summary>Contextual links: keyword|url pairs, how often to place them, and whether the resource is appended.</summary>
Public Structure CL_Struct
    Public sKWURL() As String
    Public occurs As Integer
    Public bAppendResource As Boolean
End Structure

''' <summary>One anchor of a page: its href and its text.</summary>
Public Class LinkItem
    Public Href As String
    Public Text As String
End Class
End Namespace
