Imports WSECore

''' <summary>
''' A host program: loads the extensions of the folder given, by default its own folder,
''' describes each one, invokes each of its menu items and unloads them.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        ' The first command-line argument, when given, picks the folder to scan; with no argument,
        ' the folder the program runs from is scanned.
        Dim sFolder As String = If(args.Length > 0, args(0), AppDomain.CurrentDomain.BaseDirectory)
        Dim loLoader As New CWSELoader
        loLoader.init(sFolder)
        Console.WriteLine("{0} extension(s) in {1}", loLoader.count(), sFolder)
        ' Extensions are read by position from 1 to count(), while each lookup below takes the ID
        ' string, and menu, file and requirement indexes start at 0.
        For i As Integer = 1 To loLoader.count()
            Dim sID As String = loLoader.ID(i)
            Console.WriteLine("ID: {0}", sID)
            Console.WriteLine("  Name: {0}", loLoader.Name(sID))
            Console.WriteLine("  Verbiage: {0}", loLoader.Verbiage(sID))
            Console.WriteLine("  Version: {0}", loLoader.Version(sID))
            Console.WriteLine("  extensionType: {0}", loLoader.extensionType(sID))
            Console.WriteLine("  fileName: {0}", loLoader.fileName(sID))
            Console.WriteLine("  moreInfoWebPage: {0}", loLoader.moreInfoWebPage(sID))
            For m As Integer = 0 To loLoader.MenuItemCount(sID) - 1
                Console.WriteLine("  Menu item {0}: {1} [{2}]", m, loLoader.MenuText(sID, m), loLoader.MenuTag(sID, m))
            Next
            For f As Integer = 0 To loLoader.additionalFileCount(sID) - 1
                Console.WriteLine("  Additional file {0}: {1}", f, loLoader.additionalFileName(sID, f))
            Next
            For r As Integer = 0 To loLoader.productIsRequirementCount(sID) - 1
                Console.WriteLine("  Product requirement check {0}: {1}", r, loLoader.getProductIsRequirementCheck(sID, r))
            Next
            For m As Integer = 0 To loLoader.MenuItemCount(sID) - 1
                Dim sTag As String = loLoader.MenuTag(sID, m)
                ' Each tag is passed back exactly as read from MenuTag, with a zero window handle
                ' and no record, so the sample extension answers True for every item.
                Console.WriteLine("  InvokeWS({0}) returned {1}", sTag, loLoader.InvokeWS(0, sID, "host session", Nothing, sTag))
            Next
        Next
        ' Unloads all loaded extensions once the listing is done; the loader's lookups throw after
        ' this, as the tests show.
        loLoader.unloadAssemblies()
    End Sub

End Module
