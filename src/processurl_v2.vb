' Extracts stream links and format labels from a saved page by scanning the text from the
' "yt.playerConfig" marker to the next "});". processurl_v2 takes the file path as an argument.
' urlProcess always reads temp.txt from the startup folder and also pulls og:title, og:description
' and og:image values. Each field is found by repeated InStr scans from a start marker to a stop
' string, filling fixed 21-slot arrays in page order. Entries at the same index in the url,
' signature, type and quality arrays are taken to describe the same stream. Scans end when InStr,
' given start 0 after a missing marker, throws, and unfilled slots stay Nothing.
Imports System.IO

Public Class processurl_v2

    ''' <summary>
    ''' Each field has a start marker, a stop string and a skip count added to the marker position
    ''' before Mid. URC and VQC equal their marker lengths (9 and 13), so those values begin right
    ''' after the marker.
    ''' </summary>
    Const url_st As String = "u0026url="
    Const url_sp As String = "\"
    Const URC As Integer = 9

    ''' <summary>
    ''' SIC is 5, the length of "u0026" alone, so each captured signature still begins with "sig=".
    ''' </summary>
    Const sig_st As String = "u0026sig="
    Const sig_sp As String = "\"
    Const SIC As Integer = 5

    ''' <summary>
    ''' VTC is 18 while this marker is 15 characters long, so three more characters are skipped.
    ''' Later code only tests the remainder for substrings.
    ''' </summary>
    Const vty_st As String = "u0026type=video"
    Const vty_sp As String = "\"
    Const VTC As Integer = 18
    Const vqu_st As String = "u0026quality="
    Const vqu_sp As String = ","
    Const VQC As Integer = 13

    ''' <summary>
    ''' Returns Nothing if the file can't be read, if the marker is missing (InStr with start 0
    ''' throws), or if no "});" follows (a negative Mid length throws).
    ''' </summary>
    Private Function get_Rblock(ByVal source_path As String) As String

        Dim r_code As String
        Try
            Dim sr As New System.IO.StreamReader(source_path)
            r_code = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Return Nothing
        End Try

        Try
            Dim sCodestart As Integer = InStr(1, r_code, "yt.playerConfig", CompareMethod.Binary)
            Dim sCodeend As Integer = InStr(sCodestart, r_code, "});", CompareMethod.Binary)
            Return Mid(r_code, sCodestart, sCodeend - sCodestart)
        Catch ex As Exception
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' R_code Nothing (no block found) gives no entries. The loop ends through FLAG when no marker
    ''' remains (InStr with start 0 throws) or on a 22nd entry.
    ''' </summary>
    Private Function base_url(ByVal R_code As String) As String()

        Dim url_part As String()
        ReDim url_part(20)
        Dim baseurl As String()
        ReDim baseurl(20)
        Dim start As Integer = 1
        Dim ctr As Integer = 0

        'Fetch relevant urls
        While start < Len(R_code)
            On Error GoTo FLAG
            Dim ustrt As Integer = InStr(start, R_code, url_st, CompareMethod.Binary)
            Dim ustp As Integer = InStr(ustrt, R_code, url_sp, CompareMethod.Binary)
            ' start moves to the backslash that closed this value, so the next search finds the
            ' following marker. Example: a marker at 10 and a backslash at 30 give Mid(R_code, 19,
            ' 11).
            start = ustp
            url_part(ctr) = Mid(R_code, ustrt + URC, ustp - ustrt - URC)
            baseurl(ctr) = parse(url_part(ctr))
            ctr = ctr + 1
        End While
FLAG:
        base_url = baseurl

    End Function

    'Go through the urls and parse them to right shapes
    Private Function parse(ByVal raw_url As String) As String
        ' Stays Nothing unless a "%" is seen, so a value with no escapes comes back as Nothing
        ' rather than unchanged.
        Dim real_url As String = Nothing
        Dim i As Long
        Dim hex_codeall As String
        Dim hex_chr As String
        Dim hex_codeval As String


        Try
            ' The loop bound is fixed at entry, so as replacements shorten raw_url, later Mid
            ' calls past its end return "" and match nothing.
            For i = 1 To Len(raw_url) - 1
                hex_codeall = Mid(raw_url, i, 1)
                If hex_codeall = "%" Then

                    hex_codeval = Mid(raw_url, i + 1, 2)
                    ' Escapes containing "2C" stay encoded. Any other %XX becomes the character
                    ' with that hex code, and all its occurrences are replaced at once, e.g.
                    ' "a%3Db%3Dc" becomes "a=b=c" on the first hit.
                    If Not hex_codeval.Contains("2C") Then
                        hex_codeval = "&H" & hex_codeval
                        hex_chr = Chr(Val(hex_codeval))

                        hex_codeval = Mid(raw_url, i, 3)
                        raw_url = Replace(raw_url, hex_codeval, hex_chr, 1, -1, CompareMethod.Binary)
                    End If
                    real_url = raw_url
                End If
            Next i
        Catch ex As Exception

        End Try

        parse = real_url

    End Function

    Private Function signatures(ByVal R_block As String) As String()
        Dim start, sgnst, sgnsp, ctr As Integer
        Dim sgn(20) As String
        ctr = 0
        start = 1
        On Error GoTo flag

        While ctr < 21
            sgnst = InStr(start, R_block, sig_st, CompareMethod.Binary)
            sgnsp = InStr(sgnst, R_block, sig_sp, CompareMethod.Binary)
            start = sgnsp
            ' Example: the slice "sig=S" becomes "&signature=S" below, ready to follow a base url.
            sgn(ctr) = Mid(R_block, sgnst + SIC, sgnsp - sgnst - SIC)

            'convert "sig" to "&signature"
            sgn(ctr) = sgn(ctr).Replace("sig", "&signature")

            ctr = ctr + 1
            Application.DoEvents()
        End While
flag:
        signatures = sgn

    End Function


    Private Function video_type(ByVal R_block As String) As String()

        Dim start, vtypSt, vtypsp, ctr, vtCtr As Integer
        Dim flavor(20) As String
        ctr = 0
        start = 1
        vtCtr = 0
        Try
            ' A missing marker throws and ends collection here, and later slots stay Nothing.
            While ctr < 21
                vtypSt = InStr(start, R_block, vty_st, CompareMethod.Binary)
                vtypsp = InStr(vtypSt, R_block, vty_sp, CompareMethod.Binary)
                start = vtypsp

                flavor(ctr) = Mid(R_block, vtypSt + VTC, vtypsp - vtypSt - VTC)
                ctr = ctr + 1
                Application.DoEvents()
            End While

        Catch ex As Exception

        End Try

        While vtCtr < 21
            Try


                ' Tests run in order and the first match wins, so text holding both "webm" and
                ' "mp4" becomes "Webm". Each GoTo skips the "Unknown" fallback.
                If flavor(vtCtr).Contains("webm") Then
                    flavor(vtCtr) = "Webm"
                    GoTo flg
                End If
                If flavor(vtCtr).Contains("flv") Then
                    flavor(vtCtr) = "Flv"
                    GoTo flg
                End If
                If flavor(vtCtr).Contains("mp4") And Not flavor(vtCtr).Contains("3gpp") Then
                    flavor(vtCtr) = "Mp4"
                    GoTo flg
                End If
                If flavor(vtCtr).Contains("3gpp") And flavor(vtCtr).Contains("mp4") Then
                    flavor(vtCtr) = "3gp"
                    GoTo flg
                End If
                flavor(vtCtr) = "Unknown"

            Catch ex As Exception
                ' Contains on a Nothing slot throws, so labelling stops at the first empty slot.
                Return flavor
            End Try
flg:
            vtCtr = vtCtr + 1
            Application.DoEvents()
        End While
        Return flavor
    End Function

    Private Function video_quality(ByVal R_block As String) As String()
        Dim start, vqualiSt, vqualisp, ctr, vqCtr As Integer
        Dim vq(20) As String
        ctr = 0
        start = 1
        vqCtr = 0
        Try
            While ctr < 21
                vqualiSt = InStr(start, R_block, vqu_st, CompareMethod.Binary)
                vqualisp = InStr(vqualiSt, R_block, vqu_sp, CompareMethod.Binary)
                start = vqualisp

                vq(ctr) = Mid(R_block, vqualiSt + VQC, vqualisp - vqualiSt - VQC)
                ctr = ctr + 1
                Application.DoEvents()
            End While

        Catch ex As Exception

        End Try

        While vqCtr < 21
            Try
                ' Text with "hd" is kept as captured. large, medium and small map to 480p, 360p
                ' and 240p, tested in that order.
                If vq(vqCtr).Contains("hd") Then
                    GoTo flg
                End If
                If vq(vqCtr).Contains("large") Then
                    vq(vqCtr) = "480p"
                    GoTo flg
                End If
                If vq(vqCtr).Contains("medium") Then
                    vq(vqCtr) = "360p"
                    GoTo flg
                End If
                If vq(vqCtr).Contains("small") Then
                    vq(vqCtr) = "240p"
                    GoTo flg
                End If
                vq(vqCtr) = "Unknown"
            Catch ex As Exception
                Exit While
            End Try
flg:
            vqCtr = vqCtr + 1
            Application.DoEvents()
        End While


        Return vq

    End Function


    ''' <summary>
    ''' Joins the decoded base url, the signature and "&amp;title=" plus ttl at each index, e.g.
    ''' "B", "&amp;signature=S" and "T" give "B&amp;signature=S&amp;title=T".
    ''' </summary>
    Public Function full_url(ByVal tmp_path As String, ByVal ttl As String) As String()
        Dim tmp_str As String = "&title=" & ttl
        Dim v_full(20) As String
        Dim ctr As Integer
        Dim r_block As String
        Dim base_ As String()
        Dim sgns As String()

        ctr = 0

        r_block = get_Rblock(tmp_path)

        'get video urls
        base_ = base_url(r_block)

        'get video signatures
        sgns = signatures(r_block)

        While ctr < 21
            ' The first empty base url ends the loop, so later slots stay Nothing. With no block
            ' found, all 21 slots are Nothing.
            If String.IsNullOrWhiteSpace(base_(ctr)) Then
                Exit While
            End If
            v_full(ctr) = base_(ctr) & sgns(ctr) & tmp_str
            ctr = ctr + 1
        End While

        Return (v_full)
    End Function

    ''' <summary>
    ''' Gives one "type  quality" label per index, e.g. "Mp4  360p". Because &amp; treats Nothing as
    ''' empty, slots with neither value hold only the two spaces.
    ''' </summary>
    Public Function combo_filler(ByVal tmp_path As String) As String()


        Dim combo_strings(20) As String
        Dim i As Integer = 0

        'Fetching the relevant block of the file 
        Dim R_block As String = get_Rblock(tmp_path)


        'Video Type
        Dim vtype As String() = video_type(R_block)

        'Video quality
        Dim vquality As String() = video_quality(R_block)

        While i < 21
            combo_strings(i) = vtype(i) & "  " & vquality(i)
            i = i + 1
        End While

        'Return the combo_strings
        Return combo_strings
    End Function


End Class

Public Class urlProcess

    Const url_st As String = "u0026url="
    Const sig_st As String = "u0026sig="
    Const vty_st As String = "u0026type=video"
    Const vqu_st As String = "u0026quality="

    Const url_sp As String = "\"
    Const sig_sp As String = "\"
    Const vty_sp As String = "\"
    Const vqu_sp As String = ","

    Const URC As Integer = 9
    Const SIC As Integer = 5
    Const VTC As Integer = 18
    Const VQC As Integer = 13

    ''' <summary>
    ''' Holds the three meta prefixes searched by get_videoinfo, reassigned on each call.
    ''' </summary>
    Dim v_info(2) As String

    ''' <summary>
    ''' Returns title, description and image in that order, or three Nothing entries if the file
    ''' can't be read.
    ''' </summary>
    Public Function get_videoinfo(ByVal source_path As String) As String()
        Dim content(2) As String
        Dim ctr As Integer = 0
        Dim raw_html As String
        Try
            Dim sr As New System.IO.StreamReader(source_path)
            raw_html = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Return New String() {Nothing, Nothing, Nothing}
        End Try

        v_info(0) = "<meta property=""og:title"" content="
        v_info(1) = "<meta property=""og:description"" content="
        v_info(2) = "<meta property=""og:image"" content="

        Try
            While (ctr < 3)
                Dim sstart As Integer = InStr(1, raw_html, v_info(ctr), CompareMethod.Binary)
                Dim sstp As Integer = InStr(sstart, raw_html, ">", CompareMethod.Binary)
                ' Start skips the prefix and the opening quote, and the length drops both quotes.
                ' For content="Abc"> the ">" lies prefix length plus 5 past sstart, giving length
                ' 3 and "Abc".
                content(ctr) = Mid(raw_html, sstart + v_info(ctr).Length() + 1, sstp - sstart - (v_info(ctr).Length() + 2))
                ctr = ctr + 1
                Application.DoEvents()
            End While
        Catch ex As Exception

        End Try

        Return content

    End Function

    Private Function get_relblk(ByVal source_path As String) As String 'function returns the relevant block of code as string

        Dim r_code As String
        Try
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(source_path)
            r_code = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            Return Nothing
        End Try

        Try
            Dim sCodestart As Integer = InStr(1, r_code, "yt.playerConfig", CompareMethod.Binary)
            Dim sCodeend As Integer = InStr(sCodestart, r_code, "});", CompareMethod.Binary)
            Return Mid(r_code, sCodestart, sCodeend - sCodestart)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    'Function returns a string array with complete 20+1 links located within the source html file.
    Private Function get_part(ByVal sstr As String, ByVal stpstr As String, ByVal ccnt As Integer) As String()

        ' Rereads temp.txt, the file httreq.load_page writes, on every call. sstr, stpstr and ccnt
        ' choose the field, as the marker constants do.
        Dim R_block As String = get_relblk(Application.StartupPath & "\temp.txt")
        If IsNothing(R_block) Then
            Return Nothing 'Failed to open file.....skipping entire block
        End If
        Dim parts(20) As String
        Dim start, ctr As Integer
        Dim sstr_pos, stpstr_pos As Integer
        start = 1
        ctr = 0
        While start < R_block.Length()
            ' Jumps out when no start marker remains or when a 22nd value overflows parts.
            On Error GoTo last

            sstr_pos = InStr(start, R_block, sstr, CompareMethod.Binary)
            stpstr_pos = InStr(sstr_pos, R_block, stpstr, CompareMethod.Binary)
            start = stpstr_pos

            parts(ctr) = Mid(R_block, sstr_pos + ccnt, stpstr_pos - sstr_pos - ccnt)
            ctr = ctr + 1
            Application.DoEvents()
        End While
last:

        Return parts

    End Function

    Private Function parse_link(ByVal rawlink As String) As String 'parse raw link to real link.

        ' Starts as "" rather than Nothing, so inputs without "%", or Nothing (Len 0, no
        ' iterations), come back empty.
        Dim real_link As String = ""
        Dim ii As Long

        For ii = 1 To Len(rawlink) - 1

            Dim hexcode_ As String
            Dim hexchr As String

            hexcode_ = Mid(rawlink, ii, 1)
            If hexcode_ = "%" Then
                hexcode_ = Mid(rawlink, ii + 1, 2)
                If Not hexcode_.Contains("2C") Then
                    hexcode_ = "&H" & hexcode_
                    hexchr = Chr(Val(hexcode_))
                    hexcode_ = Mid(rawlink, ii, 3)
                    rawlink = Replace(rawlink, hexcode_, hexchr, 1, -1, CompareMethod.Binary)
                End If
                real_link = rawlink
            End If

        Next ii

        parse_link = real_link

    End Function

    Public Function rel_videourl() As String()
        'Separate content according to divider

        '*Check if file returned is empty
        'Begin Filter by protocol by u0026url=

        Dim R_block As String = get_relblk(Application.StartupPath & "\temp.txt")

        If IsNothing(R_block) Then
            Return Nothing 'Failed to open file.....skipping entire block
        End If

        Const LAST_SLOT As Integer = 20
        Dim l_url(LAST_SLOT) As String
        Dim vid_url(LAST_SLOT) As String

        Dim sig_ As String()

        Dim raw_url As String()

        'Begin Filter by sig u0026sig=

        Dim w As Integer = 0
        Dim q As Integer = 0
        Dim j As Integer = 0
        raw_url = get_part(url_st, url_sp, URC)


        For Each r As String In raw_url
            ' Each of the 21 slots is decoded, and Nothing slots become "".
            l_url(w) = parse_link(raw_url(w))
            w = w + 1
        Next

        sig_ = get_part(sig_st, sig_sp, SIC)

        For Each r As String In sig_
            Try
                ' Values start with "sig=", so this gives "signature=S", and the "&" is added when
                ' joining. The first Nothing slot throws and ends the loop.
                sig_(q) = sig_(q).Replace("sig", "signature")
                q = q + 1
            Catch ex As Exception
                Exit For
            End Try
        Next

        For Each l As String In raw_url

            ' Only decoded urls containing "http" produce a link, e.g. "B&signature=S&title=" with
            ' an empty title. Other slots stay Nothing.
            If l_url(j).Contains("http") Then
                vid_url(j) = l_url(j) & "&" & sig_(j) & "&title="
            End If
            j = j + 1
        Next


        Return vid_url


    End Function

    Public Function video_t_q() As String()

        Dim R_block As String = get_relblk(Application.StartupPath & "\temp.txt")
        If IsNothing(R_block) Then
            Return Nothing 'Failed to open file.....skipping entire block
        End If
        Dim ctr As Integer = 0


        Dim vid_type As String()
        Dim vid_quality As String()
        Dim vid_metadata(20) As String

        Dim i As Integer = 0


        ' Unlike video_type, a Nothing slot is swallowed by the empty Catch and falls through to
        ' flg, so labelling continues past gaps.
        vid_type = get_part(vty_st, vty_sp, VTC)
        For Each r As String In vid_type
            Try


                If vid_type(ctr).Contains("webm") Then
                    vid_type(ctr) = "Webm"
                    GoTo flg
                End If
                If vid_type(ctr).Contains("flv") Then
                    vid_type(ctr) = "Flv"
                    GoTo flg
                End If
                ' A type with both "mp4" and "3gp" must reach the 3gp test; unmatched types get "".
                If vid_type(ctr).Contains("mp4") And Not vid_type(ctr).Contains("3gp") Then
                    vid_type(ctr) = "Mp4"
                    GoTo flg
                End If
                If vid_type(ctr).Contains("3gp") And vid_type(ctr).Contains("mp4") Then
                    vid_type(ctr) = "3gp"
                    GoTo flg
                End If
                vid_type(ctr) = ""
            Catch ex As Exception

            End Try
flg:
            ctr = ctr + 1
        Next
        ' Quality text is joined as captured, without video_quality's pixel labels.
        vid_quality = get_part(vqu_st, vqu_sp, VQC)
        For Each r As String In vid_type
            vid_metadata(i) = vid_type(i) & "  " & vid_quality(i)
            i = i + 1
        Next

        Return vid_metadata

    End Function


End Class
