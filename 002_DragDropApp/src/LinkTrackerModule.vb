' Holds program-wide link-tracking state: record layouts for queued paths and scanned files, a
' scan-step enum, and public counters, flags, timestamps and strings shared by any code that reads
' or writes them.
Imports Microsoft.Win32
Imports System.IO
Module LinkTrackerModule
    Public Structure QueueItem
        Dim Path As String
        Dim Start As Integer
        Dim Length As Integer
        Dim Flags As Integer
    End Structure

    Public Structure FileRecord
        Dim Name As String
        Dim Size As Integer
        Dim Kind As Integer
        Dim Extension As String
        Dim Timestamp As Long
        Dim Target As String
        Dim IsLink As Boolean
    End Structure
    Public Enum ScanStep
        Idle = 0
        Queued = 1
        Active = 2
        Done = 3
    End Enum
    Public PendingCount As Integer
    Public LastRunTime As Date, StartTime As Date
    Public ElapsedTicks As Long
    ''' <summary>
    ''' Both arrays are declared with upper bound 1, so each starts with two elements, indexes 0 and
    ''' 1.
    ''' </summary>
    Public QueueItems(1) As QueueItem
    Public FileRecords(1) As FileRecord

    Public TrackingLabel As String = "リンク追跡", NoMatchMessage As String = "", TempText2 As String = "", TempText3 As String = "", TempText4 As String = ""
    ''' <summary>
    ''' Application.StartupPath is read once, when the module initializes.
    ''' </summary>
    Public AppFolder As String = Application.StartupPath, ScanIndex As Integer = 0, ItemCount As Integer = 0
    Public IsRunning As Boolean = False, HasExtensionList As Boolean = False
    ''' <summary>
    ''' ExtensionListFile is a bare file name with no folder.
    ''' </summary>
    Public ExtensionList(0) As String, ExtensionListFile As String = "使用拡張子一覧.dat", IsLoaded As Boolean = False, NoMatchingFile As Boolean = False, StatusCode As Integer = 0
End Module
