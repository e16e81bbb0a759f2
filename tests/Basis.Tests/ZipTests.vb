Imports WELROLOR.Zip

Public Class ZipTests
    ''' <summary>
    ''' Each call gives a new, empty folder under the temp path with a GUID name, so tests and runs
    ''' never share files.
    ''' </summary>
    Private Shared Function NeuerOrdner() As String
        Dim p As String = IO.Path.Combine(IO.Path.GetTempPath(), "ziptest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(p)
        Return p
    End Function

    <Fact>
    Public Sub OrdnerMitPasswortPackenDurchsuchenUndEntpacken()
        Dim quelle As String = NeuerOrdner()
        Dim rnd As New Random(7)
        For i As Integer = 1 To 3
            ' VB takes the upper bound here, so the files hold 20001, 40001 and 60001 bytes; seed
            ' 7 keeps their content the same on every run.
            Dim data(20000 * i) As Byte
            rnd.NextBytes(data)
            IO.File.WriteAllBytes(IO.Path.Combine(quelle, "datei" & i & ".bin"), data)
        Next
        Dim archiv As String = IO.Path.Combine(NeuerOrdner(), "sicherung.zip")
        Dim zip As New clsZip()
        Dim prozente As New List(Of Double)
        ' Every reported percent is kept, so that after Compress the test can check that some
        ' arrived and that all lie from 0 to 100.
        AddHandler zip.FileProgress, Sub(percent As Double, readspeed As Integer) prozente.Add(percent)
        zip.AddDirectory(quelle)
        zip.ZipFile = archiv
        zip.Password = "geheim"
        Assert.True(zip.Compress())
        Assert.NotEmpty(prozente)
        Assert.All(prozente, Sub(p) Assert.InRange(p, 0.0, 100.0))

        ' A new clsZip without a password lists the entry names; they are sorted because their
        ' order is not checked.
        Dim inhalt As ArrayList = New clsZip().Browse(archiv)
        Assert.Equal({"datei1.bin", "datei2.bin", "datei3.bin"}, inhalt.Cast(Of String).OrderBy(Function(n) n).ToArray())

        Dim ziel As String = NeuerOrdner()
        Dim entpacken As New clsZip With {.ZipFile = archiv, .Password = "geheim"}
        ' Unpacking with the same password must give back each file byte for byte.
        Assert.True(entpacken.DeCompress(ziel))
        For i As Integer = 1 To 3
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(quelle, "datei" & i & ".bin")), IO.File.ReadAllBytes(IO.Path.Combine(ziel, "datei" & i & ".bin")))
        Next
    End Sub

    <Fact>
    Public Sub FalschesPasswortUndFehlendesArchivSchlagenFehl()
        Dim quelle As String = NeuerOrdner()
        IO.File.WriteAllText(IO.Path.Combine(quelle, "a.txt"), "Inhalt")
        Dim archiv As String = IO.Path.Combine(NeuerOrdner(), "a.zip")
        Dim zip As New clsZip With {.ZipFile = archiv, .Password = "richtig"}
        zip.AddDirectory(quelle)
        Assert.True(zip.Compress())

        ' ergebnis starts as Succesful, so the Failure check proves that EndProgress reported the
        ' wrong password.
        Dim ergebnis As clsZip.eZipSucces = clsZip.eZipSucces.Succesful
        Dim falsch As New clsZip With {.ZipFile = archiv, .Password = "falsch"}
        AddHandler falsch.EndProgress, Sub(s As clsZip.eZipSucces) ergebnis = s
        Assert.False(falsch.DeCompress(NeuerOrdner()))
        Assert.Equal(clsZip.eZipSucces.Failure, ergebnis)

        Dim fehlt As New clsZip With {.ZipFile = IO.Path.Combine(quelle, "gibtesnicht.zip")}
        Assert.False(fehlt.DeCompress(NeuerOrdner()))
        ' A missing archive only makes DeCompress return False and leaves a log line with
        ' 101400000002; with AbortOnError set, the same call throws.
        Assert.Contains(fehlt.LogFile.Cast(Of String), Function(l) l.Contains("101400000002"))
        fehlt.AbortOnError = True
        Assert.ThrowsAny(Of Exception)(Sub() fehlt.DeCompress(NeuerOrdner()))
    End Sub

    <Fact>
    Public Sub NeinZumUeberschreibenBehaeltVorhandeneDateien()
        Dim quelle As String = NeuerOrdner()
        IO.Directory.CreateDirectory(IO.Path.Combine(quelle, "sub"))
        For Each name As String In {"a.txt", "data.txt", "C++ Notiz.txt", "sub/b.txt", "sub/c.txt"}
            IO.File.WriteAllText(IO.Path.Combine(quelle, name), "neu " & name)
        Next
        Dim archiv As String = IO.Path.Combine(NeuerOrdner(), "sicherung.zip")
        Dim zip As New clsZip With {.ZipFile = archiv}
        zip.AddDirectory(quelle, True)
        Assert.True(zip.Compress())
        Dim gefragt As New List(Of String)
        ' Records each file the Message event asks about and answers No.
        Dim nein = Sub(File As String, Err As Long, ByRef UserResponse As clsZip.eZipUserResponse)
                       gefragt.Add(File)
                       UserResponse = clsZip.eZipUserResponse.No
                   End Sub

        Dim inhalt As Byte() = IO.File.ReadAllBytes(archiv)
        Dim nochmal As New clsZip With {.ZipFile = archiv}
        AddHandler nochmal.Message, nein
        nochmal.Files.Add(IO.Path.Combine(quelle, "a.txt"))
        ' With Message answering No, compressing a.txt again onto the existing archive returns
        ' False and leaves the archive's bytes unchanged.
        Assert.False(nochmal.Compress())
        Assert.Equal(inhalt, IO.File.ReadAllBytes(archiv))

        ' Ganzes Archiv und ausgewählte Einträge: vorhandene Dateien, auch in Unterordnern, bleiben
        For Each alle As Boolean In {True, False}
            Dim ziel As String = NeuerOrdner()
            IO.Directory.CreateDirectory(IO.Path.Combine(ziel, "sub"))
            ' Only these two files exist already, so only they must be asked about; answering No
            ' keeps "alt" in them while every other entry is written.
            IO.File.WriteAllText(IO.Path.Combine(ziel, "data.txt"), "alt")
            IO.File.WriteAllText(IO.Path.Combine(ziel, "sub", "b.txt"), "alt")
            gefragt.Clear()
            Dim entpacken As New clsZip With {.ZipFile = archiv}
            AddHandler entpacken.Message, nein
            If alle Then
                Assert.True(entpacken.DeCompress(ziel))
            Else
                Assert.True(entpacken.DeCompressFiles(archiv, ziel, New clsZip().Browse(archiv)))
            End If
            ' Entry names use a forward slash for the subfolder.
            Assert.Equal({"data.txt", "sub/b.txt"}, gefragt.OrderBy(Function(n) n).ToArray())
            Assert.Equal("alt", IO.File.ReadAllText(IO.Path.Combine(ziel, "data.txt")))
            Assert.Equal("alt", IO.File.ReadAllText(IO.Path.Combine(ziel, "sub", "b.txt")))
            Assert.Equal("neu a.txt", IO.File.ReadAllText(IO.Path.Combine(ziel, "a.txt")))
            ' Names with a plus sign and a space are extracted too.
            Assert.Equal("neu C++ Notiz.txt", IO.File.ReadAllText(IO.Path.Combine(ziel, "C++ Notiz.txt")))
            Assert.Equal("neu sub/c.txt", IO.File.ReadAllText(IO.Path.Combine(ziel, "sub", "c.txt")))
        Next
    End Sub
End Class
