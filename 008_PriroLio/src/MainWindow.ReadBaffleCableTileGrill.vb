' Parses the baffle, cable, tile and grill sections of a text held in a RichTextBox, turning each
' entry into a call to the form's Validate and Save method for that kind. Each reader turns the
' box's text into bytes and reads it line by line with a StreamReader, skipping the first line. It
' gathers each entry's lines into a scratch RichTextBox, which is validated and saved when a blank
' line, the next entry caption or the next section's heading ends it. ReadCable, ReadTile and
' ReadGrill match exactly numbered captions in sequence; the ByPrefix readers accept any line
' whose text before the first underscore is the section word. Every reader runs at most as many
' passes as its count field holds and, when no exception occurs, writes the number of entries
' actually saved back into that field.
Option Strict Off
Option Explicit On

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Saved baffles get consecutive indexes from 0 even when ValidateBaffle rejects some, because
	''' SaveBaffle always receives temp_baffle_count and that counter only grows after an accepted
	''' entry. Each pass saves at most one baffle, and the scan leaves early at the CABLE heading.
	''' </summary>
	Public Sub ReadBaffleByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
		Dim buff_counter As Integer
		Dim sLine As String = ""
        Dim baffle_col As Boolean = False

		Try

			' ASCIIEncoding replaces every character outside 0–127 with "?", so non-ASCII text
			' reaches the validators altered; ReadCableByPrefix uses UTF8Encoding instead.
			Dim encoding1 As New System.Text.ASCIIEncoding
			Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

			' ReadLine splits on CR, LF or CRLF and returns Nothing once the text is used up; the
			' loops below rely on that Nothing comparing equal to "".
			Dim memstream1 As New System.IO.MemoryStream(buffer1)
			Dim textreader1 As New System.IO.StreamReader(memstream1)
			Dim temp_baffle_count As Integer
			Dim stop_col, countval As Integer
			' Scratch buffer for the current entry; it is replaced by a new RichTextBox after
			' every save or skip rather than cleared.
			Dim rtbTemp1 As New System.Windows.Forms.RichTextBox
			Dim co As String = ""
			Dim word() As String
			Dim b_count As Integer = 0


			'skip caption line
			textreader1.ReadLine()

			'read baffles
			For buff_counter = 0 To baffle_count - 1
				'instantiate baffles group vector object
                Dim objBaffle As New BaffleVO
				baffle_col = False
				' After a blank-line stop this is the line after the blank; after a caption stop
				' the caption already sits in the buffer and this is the line after it.
				sLine = textreader1.ReadLine()
				rtbTemp1.AppendText(sLine)
				rtbTemp1.AppendText(vbCrLf)
                'check if baffle name there or not
                sLine = textreader1.ReadLine()
                b_count = 0
                ' Both lines read so far are appended without the Baffle prefix test, so a caption
                ' among them never ends the entry. A blank second line sends the pass to the Else
                ' branch, which drops the entry unvalidated.
                If sLine <> "" Then
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    'first: read baffle details
                    sLine = textreader1.ReadLine()
                    ' Gathering stops at the CABLE heading, at a line whose text before the first
                    ' underscore is Baffle, or at a blank line. At end of text sLine is Nothing,
                    ' which the <> "" test treats as blank, so the last entry is still saved.
                    Do While co <> "Baffle" And (b_count <> 2)
                        If sLine = "CABLE" Then
                            Exit Do
                        Else
                            If sLine <> "" Then
                                co = ""
                                ' "Baffle_1" has 8 characters and splits into "Baffle" and "1", so
                                ' it counts as a caption. A line of 7 or fewer characters never
                                ' does, while any longer line starting "Baffle_", detail lines
                                ' included, does.
                                If sLine.Length > 7 Then 'baff
                                    word = sLine.Split(CChar("_"))
                                    co = word(0)
                                    If co = "Baffle" Then
                                        b_count = b_count + 1
                                    End If
                                End If
                                ' A caption is neither appended nor consumed here; it stays in
                                ' sLine and the loop condition then ends the loop, leaving it to
                                ' open the next buffer.
                                If co <> "Baffle" Then
                                    rtbTemp1.AppendText(sLine)
                                    rtbTemp1.AppendText(vbCrLf)
                                    sLine = textreader1.ReadLine()
                                End If
                            Else
                                ' A blank line ends the entry: its lines are validated and, if
                                ' accepted, saved at index temp_baffle_count before the counter
                                ' moves on.
                                If sLine = "" Then
                                    baffle_col = ValidateBaffle(rtbTemp1, ver_num)
                                    If baffle_col = True Then

                                        'save baffle
                                        SaveBaffle(rtbTemp1, ver_num, temp_baffle_count)
                                        temp_baffle_count = temp_baffle_count + 1
                                        countval = countval + 1
                                    End If
                                    co = ""
                                    ' Tells the code after the loop that this entry is already
                                    ' handled, so it is not validated twice and the blank line
                                    ' does not open a buffer.
                                    stop_col = 1
                                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                                    Exit Do
                                End If
                            End If

                        End If

                    Loop
                    ' Reached when the loop stopped on a caption or CABLE. The gathered lines are
                    ' validated and saved, then a fresh buffer opens with that stopping line, so
                    ' the next pass continues from the caption.
                    If stop_col = 0 Then
                        baffle_col = ValidateBaffle(rtbTemp1, ver_num)
                        If baffle_col = True Then
                            SaveBaffle(rtbTemp1, ver_num, temp_baffle_count)
                            temp_baffle_count = temp_baffle_count + 1
                            countval = countval + 1
                        End If
                        co = ""
                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                    Else
                        ' Reset so the next pass defaults again to saving after the loop.
                        stop_col = 0
                    End If
                    ' CABLE ends the baffle section, so fewer than baffle_count passes may run.
                    If sLine = "CABLE" Then Exit For
                Else
                    ' The skipped lines go into a buffer that is replaced once the next Baffle
                    ' caption appears, so ValidateBaffle never sees this entry.
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    sLine = textreader1.ReadLine()
                    co = ""
                    ' co was cleared just above, so lines of 7 characters or fewer keep it empty
                    ' and are skipped too.
                    Do While co <> "Baffle"
                        ' If the text ends during this skip, sLine is Nothing and Length throws.
                        ' The Catch then shows the message and baffle_count keeps its old value.
                        If sLine.Length > 7 Then
                            word = sLine.Split(CChar("_"))
                            co = word(0)
                        End If
                        If co <> "Baffle" Then
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                            sLine = textreader1.ReadLine()
                        Else
                            Exit Do
                        End If
                    Loop
                    co = ""
                    ' The caption that ended the skip opens the next entry's buffer.
                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                End If
			Next

			'update baffle count
			baffle_count = temp_baffle_count

			' Reached only when the whole scan ran without an exception, after baffle_count was
			' set to the number saved; for example, 4 passes with one entry rejected leave 3.
			textreader1.Close()
			memstream1.Close()
			memstream1.Dispose()

		Catch eBaffle As Exception
			' Any exception in the scan ends here, and nothing undoes the SaveBaffle calls already
			' made.
			MsgBox("Error is in ReadBaffle")
		End Try
	End Sub

	''' <summary>
	''' Exact-caption cable reader: i counts captions and each scan looks for the literal line
	''' Cable_(i+1). A caption out of sequence is therefore treated as an ordinary detail line. The
	''' scan stops at GRILL or at end of text.
	''' </summary>
	Public Sub ReadCable(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
		Dim cable_counter, i As Integer
		Dim sLine As String = ""
		Dim cable_col As Boolean = False

		Try

			Dim encoding1 As New System.Text.ASCIIEncoding
			Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

			Dim memstream1 As New System.IO.MemoryStream(buffer1)
			Dim textreader1 As New System.IO.StreamReader(memstream1)
			' Next free cable index; at the end, the number of cables saved.
			Dim temp_fan_count As Integer
			Dim stop_col, stop_col1 As Integer
			Dim countval As Integer
			Dim rtbTemp1 As New System.Windows.Forms.RichTextBox

			'skip caption line
			textreader1.ReadLine()

			'read cable
			For cable_counter = 0 To cable_count - 1
				cable_col = False

				sLine = textreader1.ReadLine()
				stop_col = 0
				' Lines are gathered until Cable_(i+1), GRILL or end of text. Each blank line met
				' on the way saves the buffer so far and advances i, so one pass can save several
				' cables. Example: with i = 0 the loop seeks Cable_1, and after one blank line it
				' seeks Cable_2.
				If sLine <> "" Then

					'first : read cable details
					Do While sLine <> "Cable_" & (i + 1).ToString
						' End of text and the GRILL heading both leave the loop without saving;
						' the code after the loop handles the buffer.
						If Not (sLine Is Nothing OrElse sLine = "GRILL") Then
							If sLine <> "" Then
								rtbTemp1.AppendText(sLine)
								rtbTemp1.AppendText(vbCrLf)
								sLine = textreader1.ReadLine()
							Else
								' The cable gathered so far is validated and, if accepted, saved
								' at temp_fan_count and marked visible. The blank line is dropped
								' and reading continues inside the loop.
								If sLine = "" Then
									cable_col = ValidateCable(rtbTemp1, ver_num)
									If cable_col = True Then
										'save cable
										SaveCable(rtbTemp1, ver_num, temp_fan_count)
										cableObject(temp_fan_count).visibility = True
										temp_fan_count = temp_fan_count + 1
									End If
                                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                                    sLine = textreader1.ReadLine()
                                    ' stop_col1 stays 1 for the rest of this pass, so lines
                                    ' gathered after this blank line up to the stopping line are
                                    ' not validated after the loop; their buffer is replaced
                                    ' before the next pass.
                                    stop_col1 = 1
                                    i = i + 1
								End If
							End If
						Else
							Exit Do
						End If
					Loop
					'first
					If stop_col1 = 0 Then
						' No blank line ended this pass, so the whole buffer is one cable. If the
						' first line read was already the caption being sought, the loop body
						' never ran and the buffer passed here is the one carried in from before.
						cable_col = ValidateCable(rtbTemp1, ver_num)
						If cable_col = True Then
							'save cable
							SaveCable(rtbTemp1, ver_num, temp_fan_count)
							cableObject(temp_fan_count).visibility = True
							temp_fan_count = temp_fan_count + 1
						End If
                    Else
                        stop_col1 = 0
                    End If
					' GRILL begins the next section, and the end of the text ends this one, so the
					' cable scan stops here even if fewer than cable_count blocks were read.
					If sLine Is Nothing OrElse sLine = "GRILL" Then
						Exit For
					End If
					'end first
					rtbTemp1 = New System.Windows.Forms.RichTextBox
					' The caption that stopped the loop opens the next cable's buffer and i moves
					' past it. For example, with i = 0 a stop at Cable_1 leaves the next pass
					' seeking Cable_2.
					rtbTemp1.AppendText(sLine)
					rtbTemp1.AppendText(vbCrLf)

					i = i + 1

					'second : to get to next cable caption
				Else
					' Blank first line: every line up to the caption Cable_(i+1) is appended to a
					' buffer that is then replaced, so nothing in between is validated; the
					' caption found opens the new buffer.
					rtbTemp1.AppendText(sLine)
					rtbTemp1.AppendText(vbCrLf)
					sLine = textreader1.ReadLine()
					Do While sLine <> "Cable_" & (i + 1).ToString Or sLine = ""
						rtbTemp1.AppendText(sLine)
						rtbTemp1.AppendText(vbCrLf)
						sLine = textreader1.ReadLine()
					Loop
					rtbTemp1 = New System.Windows.Forms.RichTextBox
					rtbTemp1.AppendText(sLine)
					rtbTemp1.AppendText(vbCrLf)
					i = i + 1
				End If
			Next
			'update cable count
			cable_count = temp_fan_count

			' Reached only after a scan with no exception; cable_count now holds the number of
			' cables saved, which can differ from the number of passes the loop was given.
			textreader1.Close()
			memstream1.Close()
			memstream1.Dispose()

		Catch eCable As Exception
			' ReadCableByPrefix shows the same text, so the message alone does not tell which
			' reader failed; cable_count is left unchanged on this path.
			MsgBox("Error is in ReadCable")
		End Try
	End Sub

	''' <summary>
	''' Prefix variant of ReadCable: an entry ends at a blank line, at end of text, at GRILL, or at
	''' any line whose text before the first underscore is Cable, so captions need not be numbered
	''' in order. Each pass saves at most one cable.
	''' </summary>
	Public Sub ReadCableByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
		Dim cable_counter As Integer
		Dim sLine As String = ""
        Dim cable_col As Boolean = False

        Try

            ' UTF8Encoding keeps non-ASCII characters, and the StreamReader's default UTF-8
            ' decoding reads them back unchanged.
            Dim encoding1 As New System.Text.UTF8Encoding
            Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

            Dim memstream1 As New System.IO.MemoryStream(buffer1)
            Dim textreader1 As New System.IO.StreamReader(memstream1)
            Dim temp_fan_count As Integer
            Dim stop_col, stop_col1, stop_col2 As Integer
            Dim countval As Integer
            Dim rtbTemp1 As New System.Windows.Forms.RichTextBox
            Dim co As String = ""
            Dim word() As String

            'skip caption line
            textreader1.ReadLine()

            'read cable
            For cable_counter = 0 To cable_count - 1
                cable_col = False

                sLine = textreader1.ReadLine()
                stop_col = 0
                If sLine <> "" Then
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    ' The line read before this one is appended without the prefix test, so a
                    ' caption opening the pass never ends it.
                    sLine = textreader1.ReadLine()
                    'first : read cable details
                    Do While co <> "Cable"
                        If Not sLine = "GRILL" Then
                            If sLine <> "" Then
                                co = ""
                                ' "Cable_1" has 7 characters and splits into "Cable" and "1";
                                ' lines of 6 or fewer characters never count as captions.
                                If sLine.Length > 6 Then 'cable_
                                    word = sLine.Split(CChar("_"))
                                    co = word(0)
                                End If
                                If co <> "Cable" Then
                                    rtbTemp1.AppendText(sLine)
                                    rtbTemp1.AppendText(vbCrLf)
                                    sLine = textreader1.ReadLine()
                                End If
                            Else
                                If sLine = "" Then
                                    ' Blank line or end of text, since Nothing compares equal to
                                    ' "" here. The entry is validated, saved at temp_fan_count if
                                    ' accepted, and the pass ends with an empty buffer.
                                    cable_col = ValidateCable(rtbTemp1, ver_num)
                                    If cable_col = True Then
                                        'save cable
                                        SaveCable(rtbTemp1, ver_num, temp_fan_count)
                                        ' Unlike ReadCable, no visibility flag is set on the saved
                                        ' cable here.
                                        temp_fan_count = temp_fan_count + 1
                                        countval = countval + 1
                                    End If
                                    co = ""
                                    stop_col1 = 1
                                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                                    Exit Do
                                End If
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    'first
                    If stop_col1 = 0 Then
                        ' The loop stopped on a Cable caption or on GRILL: the gathered lines are
                        ' saved, and a buffer opens with the stopping line so the next pass
                        ' continues from that caption.
                        cable_col = ValidateCable(rtbTemp1, ver_num)
                        If cable_col = True Then
                            'save cable
                            SaveCable(rtbTemp1, ver_num, temp_fan_count)
                            temp_fan_count = temp_fan_count + 1
                            countval = countval + 1
                            co = ""
                        End If
                        co = ""
                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                    Else
                        stop_col1 = 0
                    End If
                    ' GRILL ends the cable section and skips the remaining passes; a Nothing line
                    ' does not match here.
                    If sLine = "GRILL" Then
                        Exit For
                    End If
                    'end first

                Else

                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    sLine = textreader1.ReadLine()
                    co = ""
                    ' Blank first line: lines up to the next Cable-prefixed line go into a buffer
                    ' that is then replaced, so ValidateCable never sees this entry.
                    Do While co <> "Cable"

                        ' If the text runs out before all cable_count passes are done, sLine is
                        ' Nothing here and Length throws. The Catch then runs and cable_count
                        ' keeps its old value.
                        If sLine.Length > 6 Then
                            word = sLine.Split(CChar("_"))
                            co = word(0)
                        End If
                        If co <> "Cable" Then
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                            sLine = textreader1.ReadLine()
                        Else

                            co = ""
                            Exit Do
                        End If
                    Loop
                    ' The caption that ended the skip opens the next buffer.
                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                End If
            Next

            'update cable count
            cable_count = temp_fan_count

            textreader1.Close()
            memstream1.Close()
            memstream1.Dispose()

        Catch eCable As Exception
            MsgBox("Error is in ReadCable")

        End Try
    End Sub

	''' <summary>
	''' Follows ReadCable's exact-caption scheme with TileRow_(i+1) captions and the BLOCKS heading
	''' as the section end, and also sets visibility flags on tileobject entries.
	''' </summary>
	Public Sub ReadTile(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
		Dim tile_counter, i As Integer
		Dim sLine As String = ""
		Dim tile_col As Boolean = False

		Try

			Dim encoding1 As New System.Text.ASCIIEncoding
			Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

			Dim memstream1 As New System.IO.MemoryStream(buffer1)
			Dim textreader1 As New System.IO.StreamReader(memstream1)
			Dim temp_tile_count As Integer
			Dim stop_col As Integer
			Dim rtbTemp1 As New System.Windows.Forms.RichTextBox

			'skip caption line
			textreader1.ReadLine()

			'read tile
			For tile_counter = 0 To tile_count - 1
				' Each index the loop reaches is flagged visible before its block is read, whether
				' or not a tile is saved there. tile_count is later lowered to the number saved,
				' so indexes at or above it can stay flagged. tileobject must have at least
				' tile_count entries, or this indexing throws into the Catch.
				tileobject(tile_counter).visibility = True
                tile_col = False
				sLine = textreader1.ReadLine()
				' Lines are gathered until TileRow_(i+1), BLOCKS or end of text, and each blank
				' line on the way saves one tile and advances i. Example: with i = 0 the loop
				' seeks TileRow_1, and after one blank line it seeks TileRow_2.
				If sLine <> "" Then
					'first : read tile detail
                    Do While sLine <> "TileRow_" & (i + 1).ToString
                        If Not (sLine Is Nothing OrElse sLine = "BLOCKS") Then
                            If sLine <> "" Then
                                rtbTemp1.AppendText(sLine)
                                rtbTemp1.AppendText(vbCrLf)
                                sLine = textreader1.ReadLine()
                            Else
                                If sLine = "" Then
                                    tile_col = ValidateTile(rtbTemp1, ver_num)
                                    If tile_col = True Then
                                        'save tile
                                        SaveTile(rtbTemp1, ver_num, temp_tile_count)
                                        tileobject(temp_tile_count).visibility = True
                                        temp_tile_count = temp_tile_count + 1
                                    End If
                                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                                    sLine = textreader1.ReadLine()
                                    ' Records that a blank line already saved a tile in this pass,
                                    ' so lines gathered after it are not validated once the loop
                                    ' ends.
                                    stop_col = 1
                                    i = i + 1
                                End If
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    'first
                    If stop_col = 0 Then
                        ' No blank line ended this tile inside the loop, so the whole buffer is
                        ' validated as one tile.
                        tile_col = ValidateTile(rtbTemp1, ver_num)
                        If tile_col = True Then
                            'save tile
                            SaveTile(rtbTemp1, ver_num, temp_tile_count)
                            tileobject(temp_tile_count).visibility = True
                            temp_tile_count = temp_tile_count + 1
                        End If
                    Else
                        stop_col = 0
                    End If
                    ' BLOCKS begins the next section, and the end of the text ends this one, so the
                    ' tile scan stops here even if fewer than tile_count blocks were read.
                    If sLine Is Nothing OrElse sLine = "BLOCKS" Then
                        Exit For
                    End If
                    'end first
                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                    ' The caption opens the next tile's buffer, and i moves on to seek the
                    ' following number.
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    i = i + 1
                    'second : go to next tile caption

                Else
                    ' Blank first line: everything up to the caption TileRow_(i+1) is skipped
                    ' without validation, and the caption found opens the new buffer.
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    sLine = textreader1.ReadLine()
                    Do While sLine <> "TileRow_" & (i + 1).ToString Or sLine = ""

                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                        sLine = textreader1.ReadLine()

                    Loop
                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    i = i + 1
				End If
			Next

			'update tile count
			tile_count = temp_tile_count

			textreader1.Close()
			memstream1.Close()
			memstream1.Dispose()

		Catch eTile As Exception
			' ReadTileByPrefix shows the same message; tile_count is updated only when the scan
			' finishes.
			MsgBox("Error is in ReadTile")
		End Try

	End Sub

	''' <summary>
	''' Same scheme as ReadCableByPrefix, matching TileRow before the first underscore instead of an exact
	''' numbered caption.
	''' </summary>
	Public Sub ReadTileByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim tile_counter As Integer
        Dim sLine As String = ""
        Dim tile_col As Boolean = False


        Try

            Dim encoding1 As New System.Text.ASCIIEncoding
            Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

            Dim memstream1 As New System.IO.MemoryStream(buffer1)
            Dim textreader1 As New System.IO.StreamReader(memstream1)
            Dim temp_tile_count As Integer
            Dim stop_col1 As Integer
            Dim countval As Integer
            Dim rtbTemp1 As New System.Windows.Forms.RichTextBox
            Dim co As String = ""
            Dim word() As String


            'skip caption line
            textreader1.ReadLine()

            'read tile
            For tile_counter = 0 To tile_count - 1
                ' As in ReadTile, every index the loop reaches is flagged visible up front; unlike
                ' ReadTile, saved tiles get no further flag here.
                tileobject(tile_counter).visibility = True
                tile_col = False
                sLine = textreader1.ReadLine()
                If sLine <> "" Then
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    ' The line read just before this one is appended without the TileRow test, so
                    ' a caption opening the pass never ends it.
                    sLine = textreader1.ReadLine

                    'first : read tile detail
                    Do While co <> "TileRow"

                        If Not sLine = "BLOCKS" Then
                            If sLine <> "" Then
                                co = ""
                                ' "TileRow_1" has 9 characters and splits into "TileRow" and "1";
                                ' a line of 8 or fewer characters never ends the entry.
                                If sLine.Length > 8 Then  'Tile_r
                                    word = sLine.Split(CChar("_"))
                                    co = word(0)
                                End If
                                If co <> "TileRow" Then
                                    rtbTemp1.AppendText(sLine)
                                    rtbTemp1.AppendText(vbCrLf)
                                    sLine = textreader1.ReadLine()
                                End If
                            Else
                                If sLine = "" Then
                                    ' Blank line or end of text: the tile is validated, saved at
                                    ' temp_tile_count if accepted, and the pass ends with an empty
                                    ' buffer.
                                    tile_col = ValidateTile(rtbTemp1, ver_num)
                                    If tile_col = True Then
                                        'save tile
                                        SaveTile(rtbTemp1, ver_num, temp_tile_count)
                                        temp_tile_count = temp_tile_count + 1
                                        countval = countval + 1
                                    End If
                                    co = ""
                                    stop_col1 = 1
                                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                                    Exit Do
                                End If
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    'first
                    If stop_col1 = 0 Then
                        ' The loop stopped on a TileRow caption or on BLOCKS: the gathered lines
                        ' are saved, and a buffer opens with that stopping line.
                        tile_col = ValidateTile(rtbTemp1, ver_num)
                        If tile_col = True Then
                            'save tile
                            SaveTile(rtbTemp1, ver_num, temp_tile_count)
                            temp_tile_count = temp_tile_count + 1
                            countval = countval + 1
                            co = ""
                        End If
                        co = ""
                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                    Else
                        stop_col1 = 0
                    End If
                    ' BLOCKS ends the tile section early; a Nothing line does not match here, so
                    ' the next pass still runs.
                    If sLine = "BLOCKS" Then
                        Exit For
                    End If
                    'end first

                Else

                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                    sLine = textreader1.ReadLine()
                    Do While co <> "TileRow"

                        ' Once the text has run out, sLine is Nothing and Length throws. The Catch
                        ' then runs and tile_count keeps its old value.
                        If sLine.Length > 8 Then
                            word = sLine.Split(CChar("_"))
                            co = word(0)
                        End If
                        If co <> "TileRow" Then
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                            sLine = textreader1.ReadLine()
                        Else

                            co = ""
                            Exit Do
                        End If
                    Loop

                    rtbTemp1 = New System.Windows.Forms.RichTextBox
                    rtbTemp1.AppendText(sLine)
                    rtbTemp1.AppendText(vbCrLf)
                End If
            Next
            'update tile count
            tile_count = temp_tile_count

            textreader1.Close()
            memstream1.Close()
            memstream1.Dispose()

        Catch eTile As Exception
            MsgBox("Error is in ReadTile")
        End Try

    End Sub

	''' <summary>
	''' Exact-caption grill reader that uses countval as its caption counter, seeking
	''' Grill_(countval+1), and treats Supplemental Cooling as the section end. Entries are read
	''' only for the file versions listed below.
	''' </summary>
	Public Sub ReadGrill(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
		Dim i As Integer
		Dim sLine As String = ""
		Dim gril_col As Boolean = False
        Dim rtbTemp1 As New System.Windows.Forms.RichTextBox

        Try

            Dim encoding1 As New System.Text.ASCIIEncoding
            Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

            Dim memstream1 As New System.IO.MemoryStream(buffer1)
            Dim textreader1 As New System.IO.StreamReader(memstream1)
            Dim countval, stop_col1 As Integer
            Dim temp_grill_count As Integer

            'skip caption line
            textreader1.ReadLine()

            ' Each version is tested by exact Double equality. For any other ver_num the loop is
            ' skipped, no grill line is read, and gril_count is still set to temp_grill_count,
            ' which is 0.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                For i = 0 To gril_count - 1
                    Dim stgrill(5) As String
                    gril_col = False


                    sLine = textreader1.ReadLine()
                    ' Lines are gathered until Grill_(countval+1), Supplemental Cooling or end of
                    ' text. Each blank line on the way saves one grill, marks it visible and
                    ' advances countval. Example: with countval = 0 the loop seeks Grill_1, and
                    ' after one blank line it seeks Grill_2.
                    If sLine <> "" Then
                        'first: to read grill detail
                        Do While sLine <> "Grill_" & (countval + 1).ToString
                            If Not (sLine Is Nothing OrElse sLine = "Supplemental Cooling") Then
                                If sLine <> "" Then
                                    rtbTemp1.AppendText(sLine)
                                    rtbTemp1.AppendText(vbCrLf)
                                    sLine = textreader1.ReadLine()
                                Else
                                    If sLine = "" Then
                                        gril_col = ValidateGrill(rtbTemp1, ver_num)
                                        If gril_col = True Then

                                            'save grill
                                            SaveGrill(rtbTemp1, ver_num, temp_grill_count)
                                            grilobject(temp_grill_count).visibility = True
                                            temp_grill_count = temp_grill_count + 1
                                        End If

                                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                                        sLine = textreader1.ReadLine()
                                        ' Stays 1 for the rest of the pass, so lines gathered
                                        ' after this blank line are not validated after the loop.
                                        stop_col1 = 1
                                        countval = countval + 1
                                    End If
                                End If

                            Else
                                Exit Do
                            End If
                        Loop


                        If stop_col1 = 0 Then
                            ' No blank line ended this grill inside the loop, so the whole buffer
                            ' is validated and saved here.
                            gril_col = ValidateGrill(rtbTemp1, ver_num)
                            If gril_col = True Then

                                'save grill
                                SaveGrill(rtbTemp1, ver_num, temp_grill_count)
                                grilobject(temp_grill_count).visibility = True
                                temp_grill_count = temp_grill_count + 1
                            End If
                        Else
                            stop_col1 = 0
                        End If
                        ' Supplemental Cooling begins the next section, and the end of the text ends
                        ' this one. Otherwise the caption that stopped the loop is already consumed
                        ' and starts the next buffer.
                        If sLine Is Nothing OrElse sLine = "Supplemental Cooling" Then
                            Exit For
                        Else
                            rtbTemp1 = New System.Windows.Forms.RichTextBox
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                            ' After a stop at Grill_1, the next pass seeks Grill_2.
                            countval = countval + 1
                        End If

                        'end first
                    Else
                        'second: to find grill name and detail
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                        ' Blank first line: lines up to Grill_(countval+1) are skipped without
                        ' validation, and that caption opens the new buffer.
                        sLine = textreader1.ReadLine()
                        Do While sLine <> "Grill_" & (countval + 1).ToString Or sLine = ""
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                            sLine = textreader1.ReadLine()
                        Loop
                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                        countval = countval + 1

                        'end for second
                    End If
                Next
            End If

            'update grill count
            gril_count = temp_grill_count

            textreader1.Close()
            memstream1.Close()
            memstream1.Dispose()

        Catch eGrill As Exception
            ' sLine holds the last line read, so the message shows where the read failed. If that
            ' line was Nothing, only the fixed text appears.
            MsgBox(sLine & "Error is in ReadGrill")
        End Try

    End Sub

    ''' <summary>
    ''' Prefix variant of ReadGrill behind the same version gate. An entry ends at a blank line, at
    ''' end of text, at Supplemental Cooling, or at any line whose text before the first underscore
    ''' is Grill. countval here only counts saves and plays no part in matching, and saved grills
    ''' get no visibility flag.
    ''' </summary>
    Public Sub ReadGrillByPrefix(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double)
        Dim i As Integer
        Dim sLine As String = ""
        Dim gril_col As Boolean = False
        Dim rtbTemp1 As New System.Windows.Forms.RichTextBox

        Try

            Dim encoding1 As New System.Text.ASCIIEncoding
            Dim buffer1 As Byte() = encoding1.GetBytes(rtbTemp.Text)

            Dim memstream1 As New System.IO.MemoryStream(buffer1)
            Dim textreader1 As New System.IO.StreamReader(memstream1)
            Dim countval, stop_col1 As Integer
            Dim temp_grill_count As Integer
            Dim co As String = ""
            Dim word() As String


            'skip caption line
            textreader1.ReadLine()

            ' Same version list as ReadGrill; any other version leaves gril_count at 0.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                For i = 0 To gril_count - 1
                    Dim stgrill(5) As String
                    gril_col = False


                    sLine = textreader1.ReadLine()
                    If sLine <> "" Then
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                        ' The line read before this one is appended without the Grill test, so a
                        ' caption opening the pass never ends it.
                        sLine = textreader1.ReadLine()
                        'first: to read grill detail
                        Do While co <> "Grill"
                            If Not sLine = "Supplemental Cooling" Then
                                If sLine <> "" Then
                                    co = ""
                                    ' "Grill_1" has 7 characters and splits into "Grill" and "1";
                                    ' shorter lines never match.
                                    If sLine.Length > 6 Then  'grill_
                                        word = sLine.Split(CChar("_"))
                                        co = word(0)
                                    End If
                                    If co <> "Grill" Then
                                        rtbTemp1.AppendText(sLine)
                                        rtbTemp1.AppendText(vbCrLf)
                                        sLine = textreader1.ReadLine()
                                    End If
                                Else
                                    If sLine = "" Then
                                        ' Blank line or end of text, since Nothing compares equal
                                        ' to "" here. The grill is validated, saved at
                                        ' temp_grill_count if accepted, and the pass ends with an
                                        ' empty buffer.
                                        gril_col = ValidateGrill(rtbTemp1, ver_num)
                                        If gril_col = True Then

                                            'save grill
                                            SaveGrill(rtbTemp1, ver_num, temp_grill_count)
                                            temp_grill_count = temp_grill_count + 1
                                            countval = countval + 1
                                        End If
                                        co = ""
                                        rtbTemp1 = New System.Windows.Forms.RichTextBox
                                        stop_col1 = 1

                                        Exit Do
                                    End If
                                End If

                            Else
                                Exit Do
                            End If

                        Loop


                        If stop_col1 = 0 Then
                            ' The loop stopped on a Grill caption or Supplemental Cooling: the
                            ' gathered lines are saved, and a buffer opens with that stopping
                            ' line.
                            gril_col = ValidateGrill(rtbTemp1, ver_num)
                            If gril_col = True Then

                                'save grill
                                SaveGrill(rtbTemp1, ver_num, temp_grill_count)
                                temp_grill_count = temp_grill_count + 1
                                countval = countval + 1
                                co = ""
                            End If
                            co = ""
                            rtbTemp1 = New System.Windows.Forms.RichTextBox
                            rtbTemp1.AppendText(sLine)
                            rtbTemp1.AppendText(vbCrLf)
                        Else
                            stop_col1 = 0
                        End If
                        ' Supplemental Cooling ends the section and skips the remaining passes.
                        If sLine = "Supplemental Cooling" Then
                            Exit For
                        End If
                        'end first
                    Else
                        'second: to find grill name and detail
                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)
                        sLine = textreader1.ReadLine()

                        co = ""
                        Do While co <> "Grill"

                            ' Once the text has run out, sLine is Nothing and Length throws, so
                            ' the Catch runs and gril_count keeps its old value.
                            If sLine.Length > 6 Then  'grill_
                                word = sLine.Split(CChar("_"))
                                co = word(0)
                            End If
                            If co <> "Grill" Then


                                rtbTemp1.AppendText(sLine)
                                rtbTemp1.AppendText(vbCrLf)
                                sLine = textreader1.ReadLine()
                            Else
                                co = ""
                                Exit Do
                            End If
                        Loop


                        rtbTemp1 = New System.Windows.Forms.RichTextBox

                        rtbTemp1.AppendText(sLine)
                        rtbTemp1.AppendText(vbCrLf)

                    End If
                Next
            End If


            'update grill count
            gril_count = temp_grill_count

            textreader1.Close()
            memstream1.Close()
            memstream1.Dispose()

        Catch eGrill As Exception
            ' ReadGrill shows the same fixed text, so the message alone does not tell the two
            ' readers apart.
            MsgBox(sLine & "Error is in ReadGrill")
        End Try

    End Sub


End Class
