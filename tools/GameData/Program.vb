Option Strict Off
Option Explicit On

''' <summary>
''' GameData.exe &lt;section folder&gt; &lt;output file&gt;: builds the encrypted game data file
''' psbktrialgamedata.yrt that SaveManager.LoadSaveData reads beside the program.
''' The folder holds one UTF-8 text file per part, named by the part number: 00_*.txt .. 25_*.txt
''' are the 26 record sections (one record a line, columns separated by ','), 26_*.txt is the
''' trial's day limit (one integer). A # starts a comment that runs to the end of the line; blank
''' lines are left out.
''' The parts are joined with ';' (no trailing ';'), the lines of a part with CRLF, the text is
''' encoded as UTF-16LE without a BOM and encrypted with App.GraphicsHelper.Encrypt under the
''' password MainForm passes to LoadSaveData.
''' Before writing, every record line is loaded with its class's own Load and its collection key
''' is checked for duplicates, the way LoadSaveData does it; any error stops the build.
''' </summary>
Module Program

    Private Const Password As String = "体験版　王国裏街道の宿場街"
    Private Const PartCount As Integer = 27

    ''' <summary>
    ''' Record class and key property of parts 0 to 25, as SaveManager's loaders use them.
    ''' </summary>
    Private ReadOnly RecordTypes As String(,) = {
        {"SummaryRecord", "Code"}, {"MapRecord", "Id"}, {"SkillRecord", "Id"}, {"PartyRecord", "FirstValue"},
        {"TaggedRecord", "First"}, {"TitledCounter", "Count"}, {"Assignment", "Id"}, {"Equipment", "Id"},
        {"BattleRecord", "FirstValue"}, {"LabelledCounter", "Count"}, {"StatusRecord", "FirstValue"},
        {"CharacterRecord", "Id"}, {"TripleCounter", "First"}, {"CropInfo", "Id"}, {"RecipeIngredient", "Id"},
        {"SpellRecord", "Id"}, {"DishData", "Id"}, {"Requirement", "Id"}, {"Material", "Id"},
        {"SoundRecord", "Id"}, {"ProgressRecord2", "Id"}, {"Upgrade", "Id"}, {"FacilityInfo", "Id"},
        {"ProposalRecord", "Id"}, {"CostRecord", "Id"}, {"RankRecord", "Id"}}

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: GameData.exe <section folder> <output file>")
            Return 2
        End If
        Try
            Dim parts(PartCount - 1) As String
            Dim records As Integer = 0
            For part = 0 To PartCount - 1
                Dim lines As List(Of String) = ReadSection(args(0), part)
                If part = PartCount - 1 Then
                    Dim days As Integer
                    If lines.Count <> 1 OrElse Not Integer.TryParse(lines(0), days) Then
                        Throw New InvalidDataException("part 26 must be one integer (the trial's day limit)")
                    End If
                    parts(part) = days.ToString()
                Else
                    CheckRecords(part, lines)
                    records += lines.Count
                    parts(part) = String.Join(vbCrLf, lines)
                End If
            Next
            Dim plain() As Byte = New UnicodeEncoding(False, False).GetBytes(String.Join(";", parts))
            Dim sealed() As Byte = App.GraphicsHelper.Encrypt(plain, Password)
            If Not App.GraphicsHelper.Decrypt(sealed, Password).SequenceEqual(plain) Then
                Throw New InvalidDataException("the cipher does not give the text back")
            End If
            Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(args(1)))
            Directory.CreateDirectory(folder)
            File.WriteAllBytes(args(1), sealed)
            Console.WriteLine("GameData: " & records & " records in 26 parts, day limit " & parts(PartCount - 1) & " -> " & args(1))
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("GameData: error: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' The data lines of part n (file nn_*.txt), without comments, trimmed, blank lines left out.
    ''' A ';' would split the file into more parts, so it is refused.
    ''' </summary>
    Private Function ReadSection(ByVal folder As String, ByVal part As Integer) As List(Of String)
        Dim files() As String = Directory.GetFiles(folder, part.ToString("00") & "_*.txt")
        If files.Length <> 1 Then
            Throw New FileNotFoundException("need exactly one file " & part.ToString("00") & "_*.txt in " & folder & " (found " & files.Length & ")")
        End If
        Dim result As New List(Of String)
        Dim lines() As String = File.ReadAllText(files(0), Encoding.UTF8).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
        For index = 0 To lines.Length - 1
            ' A # starts a comment, also after the columns of a record (no text column holds one).
            Dim line As String = lines(index)
            If line.Contains("#") Then line = line.Substring(0, line.IndexOf("#"c))
            line = line.Trim()
            If line = "" Then Continue For
            If line.Contains(";") Then
                Throw New InvalidDataException(Path.GetFileName(files(0)) & " line " & (index + 1) & ": ';' is not allowed")
            End If
            result.Add(line)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Loads each line with the part's record class (App.&lt;class&gt;.Load) and checks that its key
    ''' is unique, as LoadSaveData's Collection.Add requires.
    ''' </summary>
    Private Sub CheckRecords(ByVal part As Integer, ByVal lines As List(Of String))
        Dim recordType As Type = GetType(App.GraphicsHelper).Assembly.GetType("App." & RecordTypes(part, 0), True)
        Dim keys As New HashSet(Of String)
        For index = 0 To lines.Count - 1
            Dim record As Object = Activator.CreateInstance(recordType)
            Try
                recordType.GetMethod("Load").Invoke(record, New Object() {lines(index)})
            Catch ex As Reflection.TargetInvocationException
                Throw New InvalidDataException("part " & part & " record " & (index + 1) & ": " & RecordTypes(part, 0) & ".Load fails (" & ex.InnerException.Message & "): " & lines(index))
            End Try
            Dim key As String = "ID" & CStr(recordType.GetProperty(RecordTypes(part, 1)).GetValue(record, Nothing))
            If Not keys.Add(key) Then
                Throw New InvalidDataException("part " & part & ": key " & key & " twice: " & lines(index))
            End If
        Next
    End Sub

End Module
