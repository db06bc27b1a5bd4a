' Builds and runs database queries for a Windows Forms screen, using text looked up by numeric
' offset from StringResources. FillNextIdentifier proposes the next free number and code, and
' calls LookupLongValue repeatedly until it finds a code that no row matches. LoadGridData fills a
' DataTable, merges consecutive rows that share a key into one text block, and hands each block to
' AddGroupRows. AddGroupRows wraps the block into grid rows of up to 75 characters. The module
' shares no state between calls; every value arrives through parameters.
Imports Data.StringResources

Namespace Data
Module DatabaseUtils
    Public Sub FillNextIdentifier(ByVal database As Utilidades.ConexionBD, ByRef nextNumber As Long, ByVal codeTextBox As System.Windows.Forms.TextBox)
        'rutinaespecie
        Dim query As String = GetStringAt(5052)
        Dim reader As System.Data.DataTableReader
        reader = database.ConsultaBD_DataTableReader(query)
        ' A missing row and a null column both give 1; otherwise the stored value is incremented,
        ' so 41 becomes 42.
        If reader.Read Then
            If Not IsDBNull(reader(GetStringAt(5131))) Then
                nextNumber = Long.Parse(reader(GetStringAt(5138))) + 1
            Else
                nextNumber = 1
            End If
        Else
            nextNumber = 1
        End If
        query = GetStringAt(5145)
        reader = database.ConsultaBD_DataTableReader(query)
        If reader.Read Then
            ' A non-numeric value blanks the box, and the check after the If then puts the
            ' fallback text in it.
            If Not IsNumeric(reader(GetStringAt(5301))) Then
                codeTextBox.Text = ""
            Else
                codeTextBox.Text = reader(GetStringAt(5301)) + 1
            End If
        Else
            codeTextBox.Text = GetStringAt(1035)
        End If
        If codeTextBox.Text.Length < 1 Then codeTextBox.Text = GetStringAt(1035)
        Dim existingId As Long
        ' A result above -1 means a row already uses this code. The loop then steps the code
        ' upward until LookupLongValue returns -1. For example, if 7 and 8 are taken, the box ends
        ' at 9.
        existingId = LookupLongValue(database, codeTextBox.Text, nextNumber)
        If existingId > -1 Then
            codeTextBox.Text = existingId
            If LookupLongValue(database, codeTextBox.Text, nextNumber) > -1 Then
                Dim nextCode As Long = existingId + 1
                codeTextBox.Text = nextCode
                Do While LookupLongValue(database, codeTextBox.Text, nextNumber) > -1
                    nextCode = nextCode + 1
                    codeTextBox.Text = nextCode
                Loop
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when no row matches, otherwise the column value read from the first row.
    ''' </summary>
    Public Function LookupLongValue(ByVal database As Utilidades.ConexionBD, ByVal code As String, ByVal number As Long) As Long
        Dim reader As System.Data.DataTableReader
        ' Quote characters are trimmed from the two fragments around the "?" placeholder, and code
        ' is passed as a separate argument rather than being joined into the text. The number is
        ' appended to the end.
        reader = database.ConsultaBD_DataTableReader(GetStringAt(5310).TrimEnd("'"c) + "?" + GetStringAt(5407).TrimStart("'"c) & number, code)
        Dim result As Long = -1
        If reader.Read Then
            result = reader(GetStringAt(2341))
        End If
        ' Closed here because FillNextIdentifier may call this many times in a loop.
        reader.Close()
        Return result
    End Function
    ''' <summary>
    ''' Returns an empty string when no row has this id.
    ''' </summary>
    Public Function GetDescriptionById(ByVal database As Utilidades.ConexionBD, ByVal id As Long) As String
        Dim description As String = ""
        Dim reader As System.Data.DataTableReader
        reader = database.ConsultaBD_DataTableReader(GetStringAt(5440) & id)
        If reader.Read Then
            description = reader(GetStringAt(5578))
        End If
        Return description
    End Function
    Public Sub LoadGridData(ByVal dbConnection As System.Data.OleDb.OleDbConnection, ByVal branchId As Long, ByVal grid As System.Windows.Forms.DataGridView, ByVal filterText As String, ByVal migrationFlag As Boolean, Optional ByVal fromDate As Date = #1/1/1900#, Optional ByVal toDate As Date = #1/1/1900#)
        Dim rowIndex As Long = 0
        Dim adapter As System.Data.OleDb.OleDbDataAdapter
        Dim results As New System.Data.DataSet
        Dim query As String
        Dim lastKey As String = ""
        Dim lastSecondary As String = ""
        Dim groupId As String
        Dim groupText As String = ""
        Dim groupPrefix As String = ""
        groupId = ""

        ' Only the migration variant embeds filterText in the query.
        If migrationFlag Then
            query = GetStringAt(5585) & branchId & GetStringAt(6099) & filterText & GetStringAt(265)
        Else
            query = GetStringAt(6168) & branchId & GetStringAt(6684)
        End If
        ' Both dates must differ from the 1/1/1900 default before a range is added, so passing
        ' only one date has no effect.
        If fromDate <> #1/1/1900# And toDate <> #1/1/1900# Then
            query = query + GetStringAt(6689) + Format(fromDate, GetStringAt(6732)) + GetStringAt(6753) + Format(toDate, GetStringAt(6732)) + GetStringAt(6768)
        End If
        query = query + GetStringAt(6773)
        adapter = New System.Data.OleDb.OleDbDataAdapter(query, dbConnection)
        results.Reset()
        adapter.Fill(results, GetStringAt(7003))
        ' Existing rows are cleared even when the query returns nothing. Columns are set up only
        ' when there are results.
        grid.Rows.Clear()
        If results.Tables(GetStringAt(7003)).Rows.Count > 0 Then
            ' Column 0 shows the group key and column 1 shows the text. The hidden columns 2 to 4
            ' hold the group id, the unsplit text and the key for later use.
            grid.ColumnCount = 5
            grid.Columns(2).Visible = False
            grid.Columns(3).Visible = False
            grid.Columns(4).Visible = False
            grid.ColumnHeadersVisible = False
            grid.RowHeadersVisible = False
            grid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            grid.Columns(0).FillWeight = 15
            grid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Do While rowIndex < results.Tables(GetStringAt(7003)).Rows.Count
                Dim currentKey As String = IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7030))), "", results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7030)))
                Dim currentSecondary As String = IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668))), "", results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668)))

                ' Grouping relies on the query's ordering to keep rows with the same key and
                ' secondary value next to each other. Because lastKey and lastSecondary start
                ' empty, a first row whose key and secondary are both null joins the initial
                ' group, and groupId stays "".
                If lastKey = currentKey And lastSecondary = currentSecondary Then
                    ' A flag value of 1 puts a separator before the appended text, and
                    ' AddGroupRows later turns that separator into a line break.
                    If results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7041)) = 1 Then
                        groupText = groupText + GetStringAt(7054)
                    End If
                    groupText = groupText & results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7059))
                Else
                    ' Writes out the group that just ended. On the first row groupText is still
                    ' empty, so AddGroupRows adds nothing.
                    AddGroupRows(groupText, lastKey, groupId, grid, groupPrefix)
                    groupId = results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(268))
                    lastKey = IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7030))), "", results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7030)))
                    lastSecondary = IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668))), "", results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668)))
                    ' The prefix is the secondary value, or a fallback when it is null, then a
                    ' separator, then the first character of another column, or of a fallback.
                    groupPrefix = IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668))), GetStringAt(7082), results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(668))) & GetStringAt(7099) & Mid(IIf(IsDBNull(results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(681))), GetStringAt(7102), results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(681))), 1, 1)
                    groupText = results.Tables(GetStringAt(7003)).Rows(rowIndex)(GetStringAt(7059))
                End If
                rowIndex = rowIndex + 1
            Loop

            ' The loop writes a group only when the key changes, so the last group is written
            ' here.
            AddGroupRows(groupText, lastKey, groupId, grid, groupPrefix)
        End If
    End Sub
    Public Sub AddGroupRows(ByVal description As String, ByVal groupKey As String, ByVal groupId As String, ByVal grid As System.Windows.Forms.DataGridView, ByVal prefix As String)
        Dim position As Integer
        Dim chunkLength As Integer

        Dim fullText As String = ""
        Dim chunk As String = ""
        Dim originalText As String = ""
        ' originalText is saved before separators become break markers, so hidden column 3 keeps
        ' the unbroken text.
        description = Replace(description, GetStringAt(7119), GetStringAt(7122))
        originalText = description
        description = Replace(description, GetStringAt(7054), GetStringAt(7125))
        ' An empty description adds no rows, which is why the first flush in LoadGridData does
        ' nothing.
        If description <> "" Then
            fullText = prefix + GetStringAt(7130) + description

            chunkLength = 75
            position = 1
            Do While position <= Len(fullText)
                chunkLength = 75
                chunk = Mid(fullText, position, chunkLength)
                ' When a break marker falls inside the window, the chunk stops just before it, and
                ' the advance skips the marker. For example, a marker at position 20 gives a
                ' 19-character chunk, and position moves on by 20.
                If InStr(chunk, GetStringAt(7125)) Then
                    chunkLength = InStr(chunk, GetStringAt(7125)) - 1
                    chunk = Mid(chunk, 1, chunkLength)
                    chunkLength = chunkLength + 1
                End If
                chunk = Replace(chunk, GetStringAt(7135), "")
                If Not chunk Is Nothing Then
                    If chunk.Length > 0 Then
                        ' A single leading character is dropped if it matches, so continuation
                        ' lines do not start with it.
                        If chunk.Substring(0, 1) = GetStringAt(7138) Then
                            chunk = Mid(chunk, 2)
                        End If
                    End If
                End If
                Dim newRow As New System.Windows.Forms.DataGridViewRow
                newRow.CreateCells(grid)
                newRow.Cells(0).Value = ""
                newRow.Cells(1).Value = chunk
                newRow.Cells(2).Value = groupId
                newRow.Cells(3).Value = originalText
                newRow.Cells(4).Value = groupKey
                ' Only the first row of a group shows the key in the visible column. The rows that
                ' follow show blank.
                If position = 1 Then
                    newRow.Cells(0).Value = groupKey
                End If
                ' Each row is inserted at Rows.Count - 1, above the row that is currently last, so
                ' the chunks stay in order above it.
                grid.Rows.Insert(grid.Rows.Count - 1, newRow)
                position = chunkLength + position
            Loop
        End If

    End Sub
    Public Sub HidePanelIfContains(ByVal databaseName As String, ByVal panel As System.Windows.Forms.Panel)
        ' This only ever hides the panel and never makes it visible again.
        If databaseName.Contains(GetStringAt(7141)) Then
            panel.Visible = False
        End If
    End Sub

End Module
    Friend Class StringResources
        Friend Shared ReadOnly StringTable As Byte()
        ''' <summary>
        ''' Loads the byte table once per application domain from an embedded manifest resource. The
        ''' resource name is Base64-decoded as UTF-8 before the lookup.
        ''' </summary>
        Shared Sub New()
            If StringTable Is Nothing Then
                Dim resourceName As String = "TWFzY290YXMk"
                Dim nameBytes As Byte() = System.Convert.FromBase64String(resourceName)
                resourceName = System.Text.Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
                Dim resourceStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
                StringTable = ResourceByteReader.ReadBytes(97L, resourceStream)
            End If
        End Sub
        ''' <summary>
        ''' Each entry starts with a length prefix. If the top bit is clear, one byte gives 0 to
        ''' 127. If only the top bit is set, two bytes give 14 bits. If the top two bits are set,
        ''' four bytes give 30 bits. For example, bytes 0x81 0x04 give (1 &lt;&lt; 8) Or 4 = 260
        ''' bytes, read from the offset after the prefix.
        ''' </summary>
        Friend Shared Function GetStringAt(ByVal offset As Integer) As String
            Dim length As Integer = 0
            If (StringTable(offset) And 128) = 0 Then
                length = StringTable(offset)
                offset += 1
            Else
                If (StringTable(offset) And 64) = 0 Then
                    length = (StringTable(offset) And (Not 128)) << 8
                    length = length Or StringTable(offset + 1)
                    offset += 2
                Else
                    length = (StringTable(offset) And (Not 192)) << 24
                    length = length Or (CInt(StringTable(offset + 1)) << 16)
                    length = length Or (CInt(StringTable(offset + 2)) << 8)
                    length = length Or StringTable(offset + 3)
                    offset += 4
                End If
            End If
            ' A zero length returns an empty string without decoding anything.
            If length < 1 Then
                Return String.Empty
            End If
            ' The length counts UTF-16 bytes, not characters, so 260 bytes decode to 130
            ' characters. Interning makes repeated lookups share one string instance.
            Dim text As String = System.Text.Encoding.Unicode.GetString(StringTable, offset, length)
            Return String.Intern(text)
        End Function
    End Class
End Namespace
