Imports FirebirdSql.Data.FirebirdClient
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' State that the add-in's parts share: the IDE's objects, the tool windows, the open databases
''' and the command and reader of the query that runs.
''' </summary>
Module gVariables
    Public applicationObject As EnvDTE._DTE
    Public addInInstance As EnvDTE.AddIn
    Public ViewerWindow As EnvDTE.Window
    Public SearchWindow As EnvDTE.Window
    Public ContentsWindow As EnvDTE.Window
    Public _CodeLibFBVS As CodeLibFBVS

    Public ContentsCaption As String = "Code Library"
    Public ViewerCaption As String = "Code Library Viewer"
    Public SearchCaption As String = "Code Library Search"
    Public Caption As String
    ' GetSetting and SaveSetting keep the add-in's settings under this name.
    Public AppName As String = "CodeLibFBVS"

    ' The open databases' ChildPages, keyed by page name (the file's name).
    Public collTabPages As Collection
    Public curTabPage As ChildPage
    Public strMDB As String = ""
    Public mdbPath As String = ""
    ' A connection string is strProvider & the file's path & htPassword(page name).
    Public strProvider As String = "DataSource=localhost;User=SYSDBA;Database="
    Public htPassword As New Hashtable

    Public FbComm As FbCommand
    Public FbReader As FbDataReader
    Public fileLVI As ListViewItem
    Public isProcessing As Boolean

    Public EncryptionKey As String = "CodeLibFBVS node password"

    ''' <summary>The image list that the tree, the lists and the viewer's tabs draw from.</summary>
    Public ReadOnly Property imgList() As ImageList
        Get
            Return CodeLibFBVS.imageList2
        End Get
    End Property

    ''' <summary>
    ''' The form in which a node password is stored: a keyed one-way digest, the same for the same
    ''' text and key, so a typed password is checked by comparing digests.
    ''' </summary>
    Public Function Encrypt(ByVal text As String, ByVal key As String) As String
        Using digest As New HMACSHA256(Encoding.UTF8.GetBytes(key))
            Return Convert.ToBase64String(digest.ComputeHash(Encoding.UTF8.GetBytes(text)))
        End Using
    End Function
End Module
