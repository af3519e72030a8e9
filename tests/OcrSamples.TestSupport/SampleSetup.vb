Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Test data of the OCR samples: the engine settings the samples read from HKLM, a generated
''' SampleImages\Demo.tif, and a button click that closes and records every message box it raises.
''' </summary>
Public Module SampleSetup
    Public Const SettingsKey As String = "Software\ABBYY\SDK\10\FineReader Engine\Samples"

    ''' <summary>The lines of Demo.tif: 18 words, 70 symbols; "xqzv" is in no dictionary.</summary>
    Public ReadOnly DemoLines As String() = {"The quick brown fox jumps over", "a lazy dog and an old cat.", "Recognition of the xqzv word."}

    ''' <summary>
    ''' The samples folder, made once a test run: the samples open the key by a path with doubled backslashes,
    ''' which Mono keeps apart from this one and does not read again once it is open.
    ''' </summary>
    Private folder As String

    ''' <summary>Seeds the settings with the samples folder holding Demo.tif; returns its SampleImages folder.</summary>
    Public Function SeedSamples() As String
        If folder Is Nothing Then
            folder = IO.Path.Combine(IO.Path.GetTempPath(), "ocr-samples-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(IO.Path.Combine(folder, "SampleImages"))
            Using bitmap As New Bitmap(1200, 320), g As Graphics = Graphics.FromImage(bitmap), font As New Font("DejaVu Sans", 28)
                g.Clear(Color.White)
                For i As Integer = 0 To DemoLines.Length - 1
                    g.DrawString(DemoLines(i), font, Brushes.Black, 40, 40 + 80 * i)
                Next
                bitmap.Save(IO.Path.Combine(folder, "SampleImages", "Demo.tif"), Imaging.ImageFormat.Tiff)
            End Using
        End If
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(SettingsKey)
            key.SetValue("DllFolder", AppDomain.CurrentDomain.BaseDirectory)
            key.SetValue("SamplesFolder", folder)
            key.SetValue("Licence", "")
        End Using
        Return IO.Path.Combine(folder, "SampleImages")
    End Function

    Public Sub RemoveSettings()
        Registry.LocalMachine.DeleteSubKeyTree(SettingsKey, False)
    End Sub

    ''' <summary>
    ''' The engine object a licensed GetEngineObject hands out. The stand-in refuses every serial, so
    ''' the tests begin behind that check with the engine class made directly.
    ''' </summary>
    Public Function LicensedEngine() As FREngine.Engine
        Return CType(Activator.CreateInstance(GetType(FREngine.Engine), True), FREngine.Engine)
    End Function

    ''' <summary>Sets the Engine of a sample's loader module (Friend) by name; its LoadFREngine keeps an existing engine.</summary>
    Public Sub SetLoaderEngine(ByVal loaderModule As String, ByVal engine As FREngine.Engine)
        Type.GetType(loaderModule, True).GetField("Engine").SetValue(Nothing, engine)
    End Sub

    ''' <summary>Makes a form of the program by name, as its classes are Friend.</summary>
    Public Function NewForm(ByVal typeName As String) As Form
        Dim form As Form = CType(Activator.CreateInstance(Type.GetType(typeName, True), True), Form)
        form.Show()
        Return form
    End Function

    Public Function Find(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Clicks the named button and returns the texts of the message boxes shown meanwhile.</summary>
    Public Function Click(ByVal form As Form, ByVal buttonName As String) As List(Of String)
        Return MessagesOf(Sub() CType(Find(form, buttonName), Button).PerformClick())
    End Function

    ''' <summary>Runs the action and returns the texts of the message boxes shown meanwhile.</summary>
    Public Function MessagesOf(ByVal action As Action) As List(Of String)
        Dim messages As New List(Of String)
        Using watcher As New Timer With {.Interval = 100}
            AddHandler watcher.Tick, Sub()
                                         For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                             messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                             box.Close()
                                         Next
                                     End Sub
            watcher.Start()
            action()
        End Using
        Return messages
    End Function
End Module
