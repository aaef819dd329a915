Option Strict On 
Option Explicit On 

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting

''' <summary>
''' Abstracts the operations for the WSE framework and a remote/memory protected AppDomain used for the framework and later loading of DLLs via reflection.
''' </summary>
<Guid("374187F7-703A-47c4-A853-269F32B8FF58"), _
    ComVisible(True)> _
Public Class CWSELoader
Implements IWSEProxy

''' <summary>
''' Bound to the current domain in initRemoteLoader so AssemblyResolve can hand back this
''' assembly when the loader's proxy is unwrapped here.
''' </summary>
Private WithEvents moAppListen As AppDomain
Private moRemoteLoader As CRemoteLoader
Private moRemoteLoaderProxy As IWSEProxy
Private moAppDomain As AppDomain
''' <summary>
''' True only after the remote loader has been created and initialized; unloadAssemblies does
''' nothing while it is False.
''' </summary>
Private mbLoadedState As Boolean
Private msWSEFolder As String
Private mbCOMClient As Boolean

''' <summary>
''' Intializes the framework for .NET clients.
''' </summary>
''' <param name="sWSEFolder">The folder in which WSE dlls are located.</param>
<ComVisible(False)> _
Public Sub init(ByVal sWSEFolder As String)

    mbCOMClient = False
    msWSEFolder = sWSEFolder
    initRemoteLoader()

End Sub

''' <summary>
''' GetS the count of the ID in the WSE collection.
''' </summary>
Public Function count() As Integer Implements IWSEProxy.count

    Return moRemoteLoaderProxy.count()

End Function

''' <summary>
''' Gets the ID of the WSE at the index provided.
''' </summary>
''' <param name="i">The index within the collection or WSEs.</param>
Public Function ID(ByVal i As Integer) As String Implements IWSEProxy.ID

    Try
        ' A VB Collection sits behind this, so valid indexes run from 1 to count(). Any
        ' failure, an out-of-range index included, comes back as an empty string.
        Return moRemoteLoaderProxy.ID(i)
    Catch ex As Exception
        Return ""
    End Try

End Function

''' <summary>
''' Gets the count of menu items for the WSE Identified.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <returns>The total count of menu items available (0 +)</returns>
Public Function MenuItemCount(ByVal sID As String) As Integer Implements IWSEProxy.MenuItemCount

    Return moRemoteLoaderProxy.MenuItemCount(sID)

End Function

''' <summary>
''' Gets the SystemMenuTag for the specific menu item for the WSE Identified.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <param name="iMenuIndex">The index within the menu comlletion.</param>
''' <returns>SystemMenuTag for the specific menu item for the WSE Identified.</returns>
Public Function MenuTag(ByVal sID As String, ByVal iMenuIndex As Integer) As String Implements IWSEProxy.MenuTag

    Return moRemoteLoaderProxy.MenuTag(sID, iMenuIndex)

End Function

''' <summary>
''' Gets the MenuText for the specific menu item for the WSE Identified.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <param name="iMenuIndex">The index within the menu comlletion.</param>
''' <returns>MenuText for the specific menu item for the WSE Identified.</returns>
Public Function MenuText(ByVal sID As String, ByVal iMenuIndex As Integer) As String Implements IWSEProxy.MenuText

    Return moRemoteLoaderProxy.MenuText(sID, iMenuIndex)

End Function

''' <summary>
''' Identifies the extension type for a given IBBWebServiceExtension.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <remarks>
''' The WSEExtensionType identifies if an extension runs behind attached toolbars,
''' or the constituent page for example.  This allows clients to automatate plug ins
''' for specific WSE types.
''' </remarks>
Public Function extensionType(ByVal sID As String) As WSEExtensionTypes Implements IWSEProxy.extensionType

    Return moRemoteLoaderProxy.extensionType(sID)

End Function

''' <summary>
''' Gets the name of the extension to be displayed in configuration dialogs for the IWSEProxy.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
Public Function Name(ByVal sID As String) As String Implements IWSEProxy.Name

    Return moRemoteLoaderProxy.Name(sID)

End Function

''' <summary>
''' Gets the verbiage of the extension to be displayed in configuration dialogs for the IWSEProxy.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
Public Function Verbiage(ByVal sID As String) As String Implements IWSEProxy.Verbiage

    Return moRemoteLoaderProxy.Verbiage(sID)

End Function

''' <summary>
''' Invokes the IWSEProxy and passes the integer window handle type and active record ID of the invocation point.
''' </summary>
''' <param name="iHwnd">The handle to the window from which it was invoked.</param>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <param name="oRec">A standard RecID object for linkage to business object, if needed.</param>
Public Function InvokeWS(ByVal iHwnd As Integer, ByVal sID As String, ByVal oSessionContext As Object, Optional ByVal oRec As Object = Nothing, Optional ByVal sMenuTag As String = "") As Object Implements IWSEProxy.InvokeWS
    Return moRemoteLoaderProxy.InvokeWS(iHwnd, sID, oSessionContext, oRec, sMenuTag)
End Function

''' <summary>
''' Creates and launches a new AppDomain
''' </summary>
Private Sub initRemoteLoader()

    Try

        ' These are per-domain defaults that can be set only once, before remoting is used. A
        ' second initRemoteLoader call throws here, which is why the error is ignored. They
        ' give a 365 day lease, renewed to at least 999 minutes (16.65 hours) on each call.
        ' CRemoteLoader returns its own infinite lease, so they apply to other remoted
        ' objects.
        System.Runtime.Remoting.Lifetime.LifetimeServices.LeaseTime = TimeSpan.FromDays(365)
        System.Runtime.Remoting.Lifetime.LifetimeServices.RenewOnCallTime = TimeSpan.FromMinutes(999)

    Catch ex As Exception

    End Try

    ' Re-initializing first tears down the previous domain, so its extensions get closeDown
    ' and their DLLs are released before the folder is loaded again.
    If Not moAppDomain Is Nothing Then

        unloadAssemblies()

    End If

    ' Assigning the WithEvents field attaches moAppListen_AssemblyResolve to the current
    ' domain.
    moAppListen = AppDomain.CurrentDomain

    Dim loAppSetup As New AppDomainSetup

    If mbCOMClient Then
        ' COM clients get a base folder derived from the WSE folder, with the WSE folder as
        ' private bin path. For example, "C:\App\WSE" becomes "c:\app\custom". Every "\wse" in
        ' the lowercased path is replaced, and a path without one is only lowercased.
        loAppSetup.ApplicationBase = Replace(LCase(msWSEFolder), "\wse", "\custom")
        loAppSetup.PrivateBinPath = msWSEFolder
    Else
        loAppSetup.ApplicationBase = msWSEFolder
    End If
    loAppSetup.ApplicationName = "WSE_REMOTE_LOADER"

    Dim sAppDomainName As String

    If mbCOMClient Then
        sAppDomainName = "RE7Loader"
    Else
        sAppDomainName = "WebServiceLoader"
    End If

    'Create the AppDomain
    moAppDomain = AppDomain.CreateDomain(sAppDomainName, Nothing, loAppSetup)

    Try

        'Get a new instance of CRemoteLoader in the new AppDomain
        moRemoteLoader = CType(moAppDomain.CreateInstanceAndUnwrap("WSECore", "WSECore.CRemoteLoader"), CRemoteLoader)
        moRemoteLoader.init(msWSEFolder)

    Catch ex As Exception
        ' The loaded flag is still False, so unloadAssemblies would skip this domain.
        AppDomain.Unload(moAppDomain)
        Throw ex
    End Try

    ' Every delegating member uses moRemoteLoaderProxy without a check. init or initCOM must
    ' run first, and after unloadAssemblies those calls fail until loadAssemblies runs.
    If Not moRemoteLoader Is Nothing Then

        moRemoteLoaderProxy = moRemoteLoader

    End If
    mbLoadedState = True
End Sub

''' <summary>
''' Any other name falls through and returns Nothing, leaving resolution to the runtime.
''' </summary>
Private Function moAppListen_AssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As reflection.Assembly Handles moAppListen.AssemblyResolve
    If args.Name = GetType(CRemoteLoader).Assembly.FullName Then
        Return GetType(CRemoteLoader).Assembly
    End If
End Function

''' <summary>
''' Explicitly releases all extensions in the memory managed AppDomain.
''' </summary>
Public Sub unloadAssemblies() Implements IWSEProxy.unloadAssemblies

    If Not mbLoadedState Then
        Exit Sub
    End If

    If Not moAppDomain Is Nothing Then
        Try
            ' Extensions are told to close down while their domain still exists. Unload then
            ' aborts whatever threads remain in it and releases the files it loaded, also when a
            ' closeDown throws.
            Try
                moRemoteLoaderProxy.unloadAssemblies()
            Finally
                AppDomain.Unload(moAppDomain)
            End Try
            moAppDomain = Nothing
            moRemoteLoader = Nothing
            moRemoteLoaderProxy = Nothing
        Catch ex As Exception
            Throw ex
        Finally
            ' Cleared even when the unload throws, so a repeat call returns at once instead of
            ' retrying.
            mbLoadedState = False
        End Try
    End If

End Sub

''' <summary>
''' Reinitializes the remote AppDomain and loads the extensions into it.
''' </summary>
Public Sub loadAssemblies() Implements IWSEProxy.loadAssemblies

    ' Uses the folder and client mode from the last init or initCOM call.
    initRemoteLoader()

End Sub

''' <summary>
''' Gets the version string in 0.0.0 format of the extension the ID represents.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <returns>A string representation of the version number (0.0.0).</returns>
Public Function Version(ByVal sID As String) As String Implements IWSEProxy.Version

    Return moRemoteLoaderProxy.Version(sID)

End Function

''' <summary>
''' Gets the filename of teh originating file for the sID.
''' </summary>
''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
''' <returns>The filename compnent without a path.</returns>
Public Function fileName(ByVal sID As String) As String Implements IWSEProxy.fileName

    ' The loader returns the full path found by its folder scan.
    Return moRemoteLoaderProxy.fileName(sID)

End Function

''' <summary>
''' Provides COM callable entry point to initialize the WSE framework.
''' </summary>
''' <param name="sWSEFolder">A string containing the path to the WSE folder.  JIT Folders and LTR Folders
''' both force into the same path as home page, so for a custom folder,
''' subscribe this form initCOM() for Client-side clients in COM, the process will look in the customer
''' folder first.</param>
Public Sub initCOM(ByVal sWSEFolder As String) Implements IWSEProxy.initCOM
    ' The folder is passed unchanged to the remote loader, so the scan always uses it even
    ' though COM clients get a different base folder.
    msWSEFolder = sWSEFolder
    mbCOMClient = True
    initRemoteLoader()
End Sub

Public Function moreInfoWebPage(ByVal sID As String) As String Implements IWSEProxy.moreInfoWebPage
    Return moRemoteLoaderProxy.moreInfoWebPage(sID)
End Function

Public Function additionalFileCount(ByVal sId As String) As Integer Implements IWSEProxy.additionalFileCount
    Return moRemoteLoaderProxy.additionalFileCount(sId)
End Function

Public Function additionalFileName(ByVal sId As String, ByVal iFileInex As Integer) As String Implements IWSEProxy.additionalFileName
    Return moRemoteLoaderProxy.additionalFileName(sId, iFileInex)
End Function

Public Function getProductIsRequirementCheck(ByVal sID As String, ByVal i As Integer) As Integer Implements IWSEProxy.getProductIsRequirementCheck
    Return moRemoteLoaderProxy.getProductIsRequirementCheck(sID, i)
End Function

Public Function productIsRequirementCount(ByVal sID As String) As Integer Implements IWSEProxy.productIsRequirementCount
    Return moRemoteLoaderProxy.productIsRequirementCount(sID)
End Function

End Class
