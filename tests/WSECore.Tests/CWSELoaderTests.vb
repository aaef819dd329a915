Imports System.IO
Imports WSECore
Imports Xunit

''' <summary>
''' Drives CWSELoader as a host does, on the test's output folder, which holds WSECore.dll and
''' the sample extension Eltelix.WSESample.dll.
''' </summary>
Public Class CWSELoaderTests

    ''' <summary>
    ''' The string the sample extension returns from its ID function; tests look the extension up by
    ''' it.
    ''' </summary>
    Private Const SAMPLE_ID As String = "{6F1B2C3D-4E5F-4A6B-8C7D-9E0F1A2B3C4D}"
    Private ReadOnly msFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Returns a loader already initialised on the output folder; each test calls unloadAssemblies
    ''' on it when done.
    ''' </summary>
    Private Function loaded() As CWSELoader
        Dim loLoader As New CWSELoader
        loLoader.init(msFolder)
        Return loLoader
    End Function

    ''' <summary>A new folder under the temp folder, all lower case, holding WSECore.dll and
    ''' the sample under each of the given names.</summary>
    Private Function copyFolder(ByVal ParamArray sNames As String()) As String
        ' A fresh GUID in the name gives each call its own folder, so tests share no files; with
        ' no names given, the folder holds only WSECore.dll.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "wsecore" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        File.Copy(Path.Combine(msFolder, "WSECore.dll"), Path.Combine(sFolder, "WSECore.dll"))
        For Each sName As String In sNames
            File.Copy(Path.Combine(msFolder, "Eltelix.WSESample.dll"), Path.Combine(sFolder, sName))
        Next
        Return sFolder
    End Function

    <Fact>
    Public Sub InitLoadsTheFolderAndListsItsExtensions()
        Dim loLoader As CWSELoader = loaded()
        Assert.Equal(1, loLoader.count())
        Assert.Equal(SAMPLE_ID, loLoader.ID(1))
        ' ID positions are one-based: position 0 and a position past count() return no ID rather
        ' than throwing.
        Assert.Equal("", loLoader.ID(0))
        Assert.Equal("", loLoader.ID(2))
        loLoader.unloadAssemblies()

        ' A DLL that fails to load stops init, and the domain made for it is unloaded.
        Dim sFolder As String = copyFolder()
        ' A file with a DLL extension that is not an assembly makes init throw
        ' BadImageFormatException.
        File.WriteAllText(Path.Combine(sFolder, "Eltelix.WSEBroken.dll"), "not an assembly")
        Dim loBroken As New CWSELoader
        Assert.Throws(Of BadImageFormatException)(Sub() loBroken.init(sFolder))
        ' The private moAppDomain field is read by reflection, because reading FriendlyName of an
        ' unloaded domain throws AppDomainUnloadedException.
        Dim loDomain As AppDomain = CType(GetType(CWSELoader).GetField("moAppDomain", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(loBroken), AppDomain)
        Assert.Throws(Of AppDomainUnloadedException)(Function() loDomain.FriendlyName)
    End Sub

    <Fact>
    Public Sub InitCOMLoadsTheFolder()
        Dim sFolder As String = copyFolder("Eltelix.WSESample.dll")
        Dim loLoader As New CWSELoader
        loLoader.initCOM(sFolder)
        Assert.Equal(1, loLoader.count())
        ' fileName gives the full path of the DLL the extension was loaded from.
        Assert.Equal(Path.Combine(sFolder, "Eltelix.WSESample.dll"), loLoader.fileName(SAMPLE_ID))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub OfTwoExtensionsWithOneIDOnlyOneStays()
        ' Both copies report the same ID, so count() staying at 1 shows the loader keeps one
        ' extension per ID.
        Dim sFolder As String = copyFolder("Eltelix.WSESample.dll", "Eltelix.WSESampleCopy.dll")
        Dim loLoader As New CWSELoader
        loLoader.init(sFolder)
        Assert.Equal(1, loLoader.count())
        Assert.Equal("Sample extension", loLoader.Name(SAMPLE_ID))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub DescribesAnExtensionByItsIDInAnyCase()
        Dim loLoader As CWSELoader = loaded()
        ' Lower-casing the ID checks that lookups by ID ignore case.
        Dim sID As String = SAMPLE_ID.ToLowerInvariant()
        Assert.Equal("Sample extension", loLoader.Name(sID))
        Assert.Equal("Shows how an extension is written and loaded.", loLoader.Verbiage(sID))
        Assert.Equal("1.0.0", loLoader.Version(sID))
        Assert.Equal("https://example.com/sample-extension", loLoader.moreInfoWebPage(sID))
        Assert.Equal(WSEExtensionTypes.wsx_ModalUI, loLoader.extensionType(sID))
        Assert.Equal(Path.Combine(msFolder, "Eltelix.WSESample.dll"), loLoader.fileName(sID))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub ListsTheMenuFilesAndRequirementChecks()
        Dim loLoader As CWSELoader = loaded()
        Assert.Equal(2, loLoader.MenuItemCount(SAMPLE_ID))
        ' Menu, file and requirement-check indexes start at 0, unlike the one-based ID positions.
        Assert.Equal("Show record", loLoader.MenuText(SAMPLE_ID, 1))
        Assert.Equal("SAMPLE_RECORD", loLoader.MenuTag(SAMPLE_ID, 1))
        Assert.Equal(1, loLoader.additionalFileCount(SAMPLE_ID))
        Assert.Equal("SampleExtension.config", loLoader.additionalFileName(SAMPLE_ID, 0))
        Assert.Equal(1, loLoader.productIsRequirementCount(SAMPLE_ID))
        Assert.Equal(7, loLoader.getProductIsRequirementCheck(SAMPLE_ID, 0))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub InvokeWSHandsBackTheExtensionsAnswer()
        Dim loLoader As CWSELoader = loaded()
        ' The loader returns the extension's own answer: SAMPLE_HELLO is one of its tags, and
        ' OTHER is not.
        Assert.Equal(True, loLoader.InvokeWS(0, SAMPLE_ID, "session", Nothing, "SAMPLE_HELLO"))
        Assert.Equal(False, loLoader.InvokeWS(0, SAMPLE_ID, "session", Nothing, "OTHER"))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub AnUnknownIDThrowsArgumentException()
        Dim loLoader As CWSELoader = loaded()
        ' An ID that matches no loaded extension raises ArgumentException from Name and from
        ' fileName alike.
        Assert.Throws(Of ArgumentException)(Function() loLoader.Name("{00000000-0000-0000-0000-000000000000}"))
        Assert.Throws(Of ArgumentException)(Function() loLoader.fileName("{00000000-0000-0000-0000-000000000000}"))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub UnloadThenLoadAssembliesReloadsTheFolder()
        Dim loLoader As CWSELoader = loaded()
        loLoader.unloadAssemblies()
        ' After unloading, lookups throw; the exception type is not fixed, so any type is
        ' accepted.
        Assert.ThrowsAny(Of Exception)(Function() loLoader.Name(SAMPLE_ID))
        ' Unloading twice in a row must not throw, and loadAssemblies then reloads the folder
        ' given to init without calling init again.
        loLoader.unloadAssemblies()
        loLoader.loadAssemblies()
        Assert.Equal(1, loLoader.count())
        Assert.Equal("Sample extension", loLoader.Name(SAMPLE_ID))
        loLoader.unloadAssemblies()
    End Sub

    <Fact>
    Public Sub UnloadWithNothingLoadedDoesNothing()
        ' A loader that was never initialised can still be unloaded without throwing.
        Dim loLoader As New CWSELoader
        loLoader.unloadAssemblies()
    End Sub

End Class
