' Stand-in for the Windows shell's automation types (Shell32: Shell.Application and its folders),
' which don't exist here. It works on the file system: a device is a folder. Only the members
' that ScanMajetek calls are here. Paths are given back in the shell's form, with "\" separators
' (MONO_IOMAP=all maps them for Mono).
Imports System.IO

Namespace Global.Shell32

    Public Interface IShellDispatch6
        Function [NameSpace](vDir As Object) As Folder
        Function BrowseForFolder(Hwnd As Integer, Title As String, Options As Integer, RootFolder As Object) As Folder
    End Interface

    Public Class Shell
        Implements IShellDispatch6

        ''' <summary>The folder at vDir, or Nothing when there is no such folder.</summary>
        Public Function [NameSpace](vDir As Object) As Folder Implements IShellDispatch6.NameSpace
            Dim cesta As String = CStr(vDir)
            If String.IsNullOrEmpty(cesta) OrElse Not Directory.Exists(cesta) Then Return Nothing
            Return New Folder2(cesta)
        End Function

        ''' <summary>Lets the user pick a folder; Nothing when the dialog is cancelled.</summary>
        Public Function BrowseForFolder(Hwnd As Integer, Title As String, Options As Integer, RootFolder As Object) As Folder Implements IShellDispatch6.BrowseForFolder
            Using dlg As New System.Windows.Forms.FolderBrowserDialog With {.Description = Title}
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return Nothing
                Return [NameSpace](dlg.SelectedPath)
            End Using
        End Function
    End Class

    Public Class FolderItem
        Public ReadOnly Property Path As String
        Public ReadOnly Property Name As String

        Friend Sub New(cesta As String)
            Path = cesta.Replace("/", "\").TrimEnd("\"c)
            Name = Path.Substring(Path.LastIndexOf("\") + 1)
        End Sub
    End Class

    Public Class FolderItems
        Implements IEnumerable

        Private ReadOnly polozky As List(Of FolderItem)

        Friend Sub New(polozky As List(Of FolderItem))
            Me.polozky = polozky
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return polozky.Count
            End Get
        End Property

        Public Function Item(index As Object) As FolderItem
            Return polozky(CInt(index))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return polozky.GetEnumerator()
        End Function
    End Class

    Public Class Folder
        Public ReadOnly Property Self As FolderItem

        Friend Sub New(cesta As String)
            Self = New FolderItem(cesta)
        End Sub

        ''' <summary>The folder's files and subfolders, sorted by name.</summary>
        Public Function Items() As FolderItems
            Dim nazvy = Directory.GetFileSystemEntries(Self.Path).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
            Return New FolderItems(nazvy.Select(Function(n) New FolderItem(Self.Path & "\" & n)).ToList())
        End Function

        ''' <summary>The item of that name in this folder, or Nothing.</summary>
        Public Function ParseName(bName As String) As FolderItem
            Dim cesta As String = Self.Path & "\" & bName
            If File.Exists(cesta) OrElse Directory.Exists(cesta) Then Return New FolderItem(cesta)
            Return Nothing
        End Function

        ''' <summary>Copies a file (a path or a FolderItem) into this folder, replacing one of the same name.</summary>
        Public Sub CopyHere(vItem As Object, Optional vOptions As Object = Nothing)
            Dim zdroj As String = DejCestu(vItem)
            File.Copy(zdroj, Self.Path & "\" & IO.Path.GetFileName(zdroj.Replace("\", "/")), True)
        End Sub

        ''' <summary>Moves a file (a path or a FolderItem) into this folder.</summary>
        Public Sub MoveHere(vItem As Object, Optional vOptions As Object = Nothing)
            Dim zdroj As String = DejCestu(vItem)
            Dim cil As String = Self.Path & "\" & IO.Path.GetFileName(zdroj.Replace("\", "/"))
            If File.Exists(cil) Then File.Delete(cil)
            File.Move(zdroj, cil)
        End Sub

        Public Sub NewFolder(bName As String, Optional vOptions As Object = Nothing)
            Directory.CreateDirectory(Self.Path & "\" & bName)
        End Sub

        Private Shared Function DejCestu(vItem As Object) As String
            If TypeOf vItem Is FolderItem Then Return DirectCast(vItem, FolderItem).Path
            Return CStr(vItem)
        End Function
    End Class

    Public Class Folder2
        Inherits Folder

        Friend Sub New(cesta As String)
            MyBase.New(cesta)
        End Sub
    End Class

End Namespace
