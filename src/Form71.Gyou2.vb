' Draws a string of math markup through g as wrapped lines, turning marker characters and
' delimited segments into superscripts, stretched brackets, radicals, arcs, plus-minus signs and
' stacked fractions. Gyou2 handles the leading character of st, or a whole delimited segment, in
' one loop pass: it draws at xx plus the running offset i, adds to the width count j, then strips
' that character. When j or i passes a limit set by su, drawing restarts at xx 40 pixels lower.
' LenB's Shift_JIS byte count picks half-width or full-width spacing. The jj1 flag persists across
' passes and lowers later denominator glyphs.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns how many bytes stTarget takes in Shift_JIS; Gyou2 compares this with the character
    ''' count of a one-character string, so a result of 1 marks a single-byte character such as "A"
    ''' and a result of 2 marks a double-byte character such as a full-width kanji.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' xx and yy give the top-left start of the first line (yy is moved down 12 pixels before use),
    ''' st holds the markup text and su sets the line width: a line ends once j reaches su * 2
    ''' half-width units or i passes 27 * su pixels, so su = 10 wraps at j = 20 or i &gt; 270.
    ''' </summary>
    Sub Gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' i is the pixel offset from xx on the current line and j the width count in half-width
        ' units (single-byte glyphs add 1, double-byte ones 2); both return to 0 at each wrap. ii
        ' only drives the main loop, ix the loop over a radical's contents.
        Dim i As Integer
        Dim ii As Integer
        Dim ix As Integer
        Dim yi As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        ' p and q receive the numerator and denominator text of a "#p/q#" fraction, r the contents
        ' of a "$", "&", "@" or "¢" segment, and s the block of spaces appended to st after such a
        ' segment is consumed.
        Dim p As String
        Dim q As String
        Dim r As String
        Dim s As String
        ' Inside the shorter-numerator fraction layout, k1 keeps the pen position just after a
        ' numerator root sign and k2 the number of numerator characters from that sign to the end,
        ' which together size the root's overline; k is reused for the fraction bar length.
        Dim k1 As Integer
        Dim k2 As Integer
        ' p4 is the index of a segment's closing delimiter in the shortened st, and f is reused
        ' first as the start of a radical's overline and later as the horizontal centering shift
        ' inside a fraction.
        Dim p4 As Integer
        Dim f As Integer
        ' j1 is the numerator pen position; j2 becomes 6 and j4 becomes 2 when the numerator holds
        ' a root sign, widening the bar and shifting the denominator; j3, j5 and j6 are the start
        ' and candidate ends of that root's overline; j7 indexes the numerator and denominator
        ' characters.
        Dim j1 As Integer
        Dim j2 As Integer
        Dim j3 As Integer
        Dim j4 As Integer
        Dim j5 As Integer
        Dim j6 As Integer
        Dim j7 As Integer

        ' Scratch image for the bracket glyphs: each one is drawn into this 50 by 100 bitmap and
        ' copied out at 50 by 200, so the bracket comes out twice as tall as it was drawn while
        ' keeping its width.
        Dim c_bmp As New Bitmap(50, 100)
        Dim c_g As Graphics = Graphics.FromImage(c_bmp)

        ' An empty st ends the call before any drawing, and so does Nothing, because the VB =
        ' operator treats Nothing as an empty string; the scratch objects are released here since
        ' Exit Sub skips the disposal at the bottom.
        If st = "" Then
            c_g.Dispose()
            c_bmp.Dispose()
            Exit Sub
        End If

        ' jj1 starts False for each call and is changed only by the "Þ" and "Ý" markers and by the
        ' root markers inside a denominator; once True it stays True for every later fraction in
        ' the string until a "Ý" is met.
        Dim jj1 As Boolean = False
        ' yi is the vertical step between wrapped lines, and the 12-pixel shift of yy leaves room
        ' above the first line for superscripts and fraction numerators, which are drawn 12 or
        ' more pixels above yy.
        yi = 40
        yy = 12 + yy
        i = 0
        j = 0

        ' The bound st.Length is read once, so the loop runs as many times as st had characters on
        ' entry; each pass handles the leading character and strips it at the end, and branches
        ' that swallow a whole segment pad st with spaces so the remaining passes still find
        ' characters to read.
        For ii = 1 To st.Length
            ' "Þ" and "Ý" switch jj1 on and off without drawing anything or moving i or j, so they
            ' can sit anywhere in the text before the fractions they are meant to affect.
            If Strings.Left(st, 1) = "Þ" Then
                jj1 = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    jj1 = False
                Else
                    ' Characters ordering from "a" up to just before "{" are drawn with fntcc, 2
                    ' pixels higher than other text; they are tested before every marker, so each
                    ' marker listed below must order outside that range to be recognised.
                    If Strings.Left(st, 1) >= "a"c And Strings.Left(st, ii) < "{" Then
                        g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        ' "m" and "w" get a 22-pixel advance and every other character in this
                        ' range 15, so "mx" moves i by 37 while adding only 2 to j.
                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        j = j + 1
                    Else
                        ' A "$...$" segment is drawn as one fnti string. For st = "$ab$c", r
                        ' becomes "ab", st becomes "$c" followed by seven spaces, i grows by 64
                        ' and j by 2; the pass-end removal then drops the closing "$", leaving "c"
                        ' for the next pass.
                        If Strings.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) + "   "
                            p4 = st.IndexOf("$")
                            ' A segment without its closing "$" leaves p4 at -1, and Strings.Left
                            ' then raises an ArgumentException, so the markup must always pair its
                            ' delimiters.
                            r = Strings.Left(st, p4)
                            s = ""
                            For l = 1 To r.Length + 2
                                s = s + " "
                            Next
                            ' r.Length + 2 spaces are appended in place of the characters
                            ' swallowed here; later passes reach these spaces through the fallback
                            ' branch, where each is drawn blank yet still adds 14 to i and 1 to j
                            ' and can bring on a wrap.
                            st = st.Remove(0, p4) + s

                            g.DrawString(r, fnti, Brushes.Black, xx + i + 3, yy)
                            ' The advance is a flat 32 pixels per character of r, whatever the
                            ' characters are, and j counts each of them as one half-width unit.
                            i = i + r.Length * 32
                            j = j + r.Length
                        Else
                            ' "Ò" and "Ó" give a small fntt "2" or "3" raised 12 pixels as a
                            ' superscript, taking 12 pixels and one unit of j.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                i = i + 12
                                j = j + 1
                            Else
                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                    i = i + 12
                                    j = j + 1
                                Else
                                    ' "~" and "¡" give a small fntt "3" or "4" at the normal text
                                    ' height rather than raised, each also taking 12 pixels and
                                    ' one unit of j.
                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                                        i = i + 12
                                        j = j + 1
                                    Else
                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                                            i = i + 12
                                            j = j + 1
                                        Else
                                            If Strings.Left(st, 1) = "Í" Then
                                                ' Each bracket marker clears the whole scratch
                                                ' bitmap to white before drawing its glyph, so
                                                ' nothing from the previous bracket is left behind;
                                                ' the negative x of -7 or -4 shifts the glyph left
                                                ' inside the bitmap.
                                                c_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                c_g.DrawString("(", fnt, Brushes.Black, -7, 0)
                                                ' The full 50 by 200 white rectangle is copied
                                                ' starting 12 pixels above yy, so it covers whatever
                                                ' was already drawn in that box; text drawn after it
                                                ' lands on top and stays visible.
                                                g.DrawImage(c_bmp, xx + i + 5, yy - 12, 50, 200)
                                                i = i + 11
                                                j = j + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then
                                                    c_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    c_g.DrawString(")", fnt, Brushes.Black, -4, 0)
                                                    g.DrawImage(c_bmp, xx + i + 3, yy - 12, 50, 200)
                                                    ' Closing brackets advance 12 pixels (14 - 5 + 3)
                                                    ' while opening ones advance 11, and both count as
                                                    ' one unit of j.
                                                    i = i + 14 - 5 + 3
                                                    j = j + 1
                                                Else
                                                    If Strings.Left(st, 1) = "Ú" Then
                                                        c_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        c_g.DrawString("{", fnt, Brushes.Black, -7, 0)
                                                        g.DrawImage(c_bmp, xx + i + 5, yy - 12, 50, 200)
                                                        i = i + 11
                                                        j = j + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then
                                                            c_g.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            c_g.DrawString("}", fnt, Brushes.Black, -4, 0)
                                                            g.DrawImage(c_bmp, xx + i + 3, yy - 12, 50, 200)
                                                            i = i + 14 - 5 + 3
                                                            j = j + 1
                                                        Else
                                                            ' An "&...&" segment becomes a square root: the root
                                                            ' sign is drawn, then each character of r on its own
                                                            ' pass of the inner loop, then an overline over the
                                                            ' characters; r is cut from st with the same padding
                                                            ' rule as the "$" branch.
                                                            If Strings.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                p4 = st.IndexOf("&")
                                                                r = Strings.Left(st, p4)
                                                                s = ""
                                                                For l = 1 To r.Length + 2
                                                                    s = s + " "
                                                                Next
                                                                st = st.Remove(0, p4) + s
                                                                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                                                                i = i + 22
                                                                ' f records where the radicand starts, just past the
                                                                ' 22-pixel root sign, so the overline drawn after
                                                                ' the inner loop begins there.
                                                                f = i
                                                                ' Inside the radical each character of r is taken
                                                                ' from the front of r and then removed, mirroring
                                                                ' how the outer loop walks st; letters use the same
                                                                ' fntcc rule and 15 or 22 pixel advance as outside.
                                                                For ix = 1 To r.Length
                                                                    If Strings.Left(r, 1) >= "a"c And Strings.Left(r, ii) < "{" Then
                                                                        g.DrawString(Strings.Left(r, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                                                                        If Strings.Left(r, 1) = "m" Or Strings.Left(r, 1) = "w" Then
                                                                            i = i + 22
                                                                        Else
                                                                            i = i + 15
                                                                        End If
                                                                        j = j + 1
                                                                    Else
                                                                        ' A "^" inside a radical gives a small "2" at text
                                                                        ' height with a 12-pixel advance, so "&x^&" reads as
                                                                        ' the square root of x squared.
                                                                        If Strings.Left(r, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                                                                            i = i + 12
                                                                            j = j + 1
                                                                        Else
                                                                            g.DrawString(Strings.Left(r, 1), fnt, Brushes.Black, xx + i, yy)
                                                                            ' Characters ordering from "(" up to just before ":"
                                                                            ' (brackets, signs, the point, the slash and the
                                                                            ' digits) advance 14 pixels, and anything else 28,
                                                                            ' leaving room for full-width characters.
                                                                            If Strings.Left(r, 1) >= "("c And Strings.Left(r, ii) < ":" Then
                                                                                i = i + 14
                                                                                j = j + 1
                                                                            Else
                                                                                i = i + 28
                                                                                j = j + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    r = r.Remove(0, 1)
                                                                Next
                                                                ' The overline runs from the radicand start to the
                                                                ' final pen position one pixel below yy; for
                                                                ' "&x+1&", x adds 15 and "+" and "1" add 14 each, so
                                                                ' the line is 43 pixels long.
                                                                g.DrawLine(pen1b, xx + f, yy + 1, xx + i, yy + 1)
                                                            Else
                                                                ' An "@...@" segment is drawn as one fnt string with
                                                                ' a flat 16 pixels per character, half the spacing
                                                                ' of the "$" segment.
                                                                If Strings.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    p4 = st.IndexOf("@")
                                                                    r = Strings.Left(st, p4)
                                                                    s = ""
                                                                    For l = 1 To r.Length + 2
                                                                        s = s + " "
                                                                    Next
                                                                    st = st.Remove(0, p4) + s
                                                                    g.DrawString(r, fnt, Brushes.Black, xx + i + 3, yy)
                                                                    i = i + r.Length * 16
                                                                    j = j + r.Length
                                                                Else
                                                                    ' A "¢...¢" segment is drawn like "@" text and then
                                                                    ' capped with an arc; two-character contents get a
                                                                    ' 24-pixel-wide arc and any other length a 36-pixel
                                                                    ' one, both 10 pixels tall.
                                                                    If Strings.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        p4 = st.IndexOf("¢")
                                                                        r = Strings.Left(st, p4)
                                                                        s = ""
                                                                        For l = 1 To r.Length + 2
                                                                            s = s + " "
                                                                        Next
                                                                        st = st.Remove(0, p4) + s

                                                                        g.DrawString(r, fnt, Brushes.Black, xx + i + 3, yy)
                                                                        If r.Length = 2 Then
                                                                            ' GDI+ measures arc angles clockwise from the
                                                                            ' positive x axis, so a 170-degree sweep from 185
                                                                            ' degrees traces the upper half of the ellipse,
                                                                            ' leaving a small gap at each end.
                                                                            g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else

                                                                            g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        i = i + r.Length * 16
                                                                        j = j + r.Length
                                                                    Else
                                                                        ' "Æ" stacks a "+" 2 pixels above yy over a "-" 8
                                                                        ' pixels below it, forming a plus-minus sign 17
                                                                        ' pixels wide.
                                                                        If Strings.Left(st, 1) = "Æ" Then
                                                                            g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                                                                            g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                                                                            i = i + 17
                                                                            j = j + 1
                                                                        Else
                                                                            ' A "^" outside a radical or fraction gives the same
                                                                            ' small "2" at text height, taking 12 pixels.
                                                                            If Strings.Left(st, 1) = "^" Then
                                                                                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                                                                                i = i + 12
                                                                                j = j + 1
                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                                                                    i = i + 12
                                                                                    j = j + 1
                                                                                Else
                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                                                                                        i = i + 12
                                                                                        j = j + 1
                                                                                    Else
                                                                                        ' A "#p/q#" segment becomes a stacked fraction. For
                                                                                        ' "#1/2#", p becomes "1" and q "2", and the closing
                                                                                        ' "#" is left at the front of st for the pass-end
                                                                                        ' removal; a missing "/" or closing "#" makes p4 -1
                                                                                        ' and Strings.Left raises an ArgumentException.
                                                                                        If Strings.Left(st, 1) = "#" Then
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            p4 = st.IndexOf("/")
                                                                                            p = Strings.Left(st, p4)

                                                                                            ' The blocks of spaces, each holding one full-width
                                                                                            ' space, are appended so st stays long enough for
                                                                                            ' the passes still to run after the numerator and
                                                                                            ' denominator have been cut out.
                                                                                            st = st.Remove(0, p4 + 1) + "                   　  "
                                                                                            p4 = st.IndexOf("#")
                                                                                            q = Strings.Left(st, p4)
                                                                                            st = st.Remove(0, p4) + "                    　 "
                                                                                            ' A 2-pixel gap separates a fraction from the text
                                                                                            ' before it, added before the layout is chosen so it
                                                                                            ' applies to all three cases.
                                                                                            i = i + 2

                                                                                            ' A numerator of exactly "0" prints a single 0 in
                                                                                            ' the text line with a 15-pixel advance, ignoring
                                                                                            ' the denominator, which has already been cut from
                                                                                            ' st.
                                                                                            If p = "0" Then
                                                                                                g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                                                                                                i = i + 15
                                                                                                j = j + 1
                                                                                            Else
                                                                                                ' A denominator of exactly "1" prints the numerator
                                                                                                ' inline with no bar, at 15 pixels and one unit of j
                                                                                                ' per character.
                                                                                                If q = "1" Then
                                                                                                    g.DrawString(p, fnt, Brushes.Black, xx + i, yy)
                                                                                                    i = i + p.Length * 15
                                                                                                    j = j + p.ToString.Length
                                                                                                Else
                                                                                                    ' Otherwise the layout depends on which part is
                                                                                                    ' longer: a shorter numerator is shifted right over
                                                                                                    ' the denominator, and a numerator of equal or
                                                                                                    ' greater length stays put while the denominator is
                                                                                                    ' shifted.
                                                                                                    If p.ToString.Length < q.ToString.Length Then
                                                                                                        ' f centers the shorter numerator at 7 pixels, half
                                                                                                        ' a character width, per character of difference;
                                                                                                        ' for p = "1" and q = "x+1", f is 14 and the
                                                                                                        ' numerator starts 14 pixels further right.
                                                                                                        f = (q.ToString.Length - p.ToString.Length) * 7

                                                                                                        ' Numerator glyphs are placed from j1, which starts
                                                                                                        ' 5 pixels into the fraction and grows by each
                                                                                                        ' glyph's advance; f is added only when drawing, so
                                                                                                        ' j1 itself stays unshifted.
                                                                                                        j1 = xx + i + 5
                                                                                                        j2 = 0
                                                                                                        j3 = 0
                                                                                                        j4 = 0
                                                                                                        j5 = 0
                                                                                                        j6 = 0
                                                                                                        For j7 = 0 To p.Length - 1
                                                                                                            ' A root sign in the numerator is drawn 12 pixels
                                                                                                            ' above yy and advances j1 by 17; k1 keeps the
                                                                                                            ' position after it for the overline drawn once the
                                                                                                            ' loop ends.
                                                                                                            If p.Substring(j7, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, j1 + f, yy - 12)
                                                                                                                j3 = j1 + 15 + 5
                                                                                                                j1 = j1 + 15 + 2
                                                                                                                j2 = 6
                                                                                                                j4 = 2
                                                                                                                k1 = j1
                                                                                                                ' k2 counts from the first root sign to the end of
                                                                                                                ' p, the sign included, so for p = "√3" k2 is 2.
                                                                                                                k2 = p.Length - p.IndexOf("√")
                                                                                                            Else
                                                                                                                ' Inside a numerator the plus-minus is drawn
                                                                                                                ' smaller-spaced than in the text line: "+" at 14
                                                                                                                ' and "-" at 4 pixels above yy, with a 14-pixel
                                                                                                                ' advance.
                                                                                                                If p.Substring(j7, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, j1 + f, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, j1 + f, yy - 4)
                                                                                                                    j1 = j1 + 14
                                                                                                                Else
                                                                                                                    ' "^" and "~" in a numerator give small superscript
                                                                                                                    ' "2" and "3" at numerator height, shifted 4 pixels
                                                                                                                    ' right, each taking 10 pixels.
                                                                                                                    If p.Substring(j7, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, j1 + f + 4, yy - 12)
                                                                                                                        j1 = j1 + 10
                                                                                                                    Else
                                                                                                                        If p.Substring(j7, 1) = "~" Then
                                                                                                                            g.DrawString("3", fntt, Brushes.Black, j1 + f + 4, yy - 12)
                                                                                                                            j1 = j1 + 10
                                                                                                                        Else
                                                                                                                            ' Numerator letters from "a" to "z" use fntcc 3
                                                                                                                            ' pixels higher than other numerator glyphs; both
                                                                                                                            ' kinds advance 14 pixels.
                                                                                                                            If p.Substring(j7, 1) >= "a" And p.Substring(j7, 1) <= "z" Then
                                                                                                                                g.DrawString(p.Substring(j7, 1), fntcc, Brushes.Black, j1 + f, yy - 12 - 5 + 2)
                                                                                                                            Else
                                                                                                                                g.DrawString(p.Substring(j7, 1), fnt, Brushes.Black, j1 + f, yy - 12)
                                                                                                                            End If
                                                                                                                            j1 = j1 + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                If j2 = 6 Then
                                                                                                                    If p.Substring(j7, 1) = "+" Or p.Substring(j7, 1) = "-" Then
                                                                                                                        j6 = j1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline for this layout is sized from k2
                                                                                                        ' rather than from the glyphs actually drawn; for p
                                                                                                        ' = "√3" it starts at k1 + f and is 15 * 2 - 7 = 23
                                                                                                        ' pixels long, 11 pixels above yy.
                                                                                                        If p.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, k1 + f, yy - 11,
                                                                                                                                             k1 + f + 15 * k2 - 7, yy - 11)
                                                                                                        End If
                                                                                                        ' Denominator glyphs sit on a fixed 15-pixel grid
                                                                                                        ' starting 5 pixels into the fraction, with plain
                                                                                                        ' characters 11 pixels below yy; letters are raised
                                                                                                        ' to 8 below and the small "2" and "3" dropped to 13
                                                                                                        ' below.
                                                                                                        For j7 = 0 To q.Length - 1
                                                                                                            If q.Substring(j7, 1) >= "a" And q.Substring(j7, 1) <= "z" Then
                                                                                                                g.DrawString(q.Substring(j7, 1),
                                                                                                                             fntcc,
                                                                                                                             Brushes.Black,
                                                                                                                             xx + i + 5 +
                                                                                                                             15 * j7,
                                                                                                                             23 + yy - 12 - 5 + 2
                                                                                                                             )
                                                                                                            Else
                                                                                                                If q.Substring(j7, 1) = "^" Then
                                                                                                                    g.DrawString("2",
                                                                                                                                 fntt,
                                                                                                                                 Brushes.Black,
                                                                                                                                 xx + i + 5 +
                                                                                                                                 15 * j7,
                                                                                                                                 23 + yy - 12 + 2
                                                                                                                                 )
                                                                                                                Else
                                                                                                                    If q.Substring(j7, 1) = "~" Then
                                                                                                                        g.DrawString("3",
                                                                                                                                     fntt,
                                                                                                                                     Brushes.Black,
                                                                                                                                     xx + i + 5 +
                                                                                                                                     15 *
                                                                                                                                     j7,
                                                                                                                                     23 + yy - 12 + 2
                                                                                                                                     )
                                                                                                                    Else
                                                                                                                        ' "ß" and "á" in a denominator draw a root sign 15
                                                                                                                        ' pixels below yy followed by a short overline, 10
                                                                                                                        ' pixels for "ß" and 25 for "á", starting 25 pixels
                                                                                                                        ' after the sign; they also set jj1, which lowers
                                                                                                                        ' later denominator glyphs.
                                                                                                                        If q.Substring(j7, 1) = "ß" Then
                                                                                                                            g.DrawString("√",
                                                                                                                                         fnt,
                                                                                                                                         Brushes.Black,
                                                                                                                                         xx + i + 5 +
                                                                                                                                         15 * j7,
                                                                                                                                         23 + yy - 8
                                                                                                                                         )
                                                                                                                            jj1 = True
                                                                                                                            g.DrawLine(pen1b,
                                                                                                                                         xx + i + 15 + 15 * (j7 + 1),
                                                                                                                                         25 + yy - 9,
                                                                                                                                         xx + i + 15 + 15 * (j7 + 1) + 10,
                                                                                                                                         25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If q.Substring(j7, 1) = "á" Then
                                                                                                                                g.DrawString("√",
                                                                                                                                             fnt,
                                                                                                                                             Brushes.Black,
                                                                                                                                             xx + i + 5 +
                                                                                                                                             15 * j7,
                                                                                                                                             23 + yy - 8
                                                                                                                                             )
                                                                                                                                jj1 = True
                                                                                                                                g.DrawLine(pen1b,
                                                                                                                                             xx + i + 15 + 15 * (j7 + 1),
                                                                                                                                             25 + yy - 9,
                                                                                                                                             xx + i + 15 + 15 * (j7 + 1) + 25,
                                                                                                                                             25 + yy - 9)
                                                                                                                            Else
                                                                                                                                ' With jj1 False plain denominator characters sit 11
                                                                                                                                ' pixels below yy; with jj1 True they drop to 15
                                                                                                                                ' below, level with a root sign drawn by "ß" or "á".
                                                                                                                                If jj1 = False Then
                                                                                                                                    g.DrawString(q.Substring(j7, 1),
                                                                                                                                                 fnt,
                                                                                                                                                 Brushes.Black,
                                                                                                                                                 xx + i + 5 +
                                                                                                                                                 15 * j7,
                                                                                                                                                 23 + yy - 12
                                                                                                                                                 )
                                                                                                                                Else
                                                                                                                                    g.DrawString(q.Substring(j7, 1),
                                                                                                                                                 fnt,
                                                                                                                                                 Brushes.Black,
                                                                                                                                                 xx + i + 5 +
                                                                                                                                                 15 * j7,
                                                                                                                                                 23 + yy - 8
                                                                                                                                                 )
                                                                                                                                End If
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The bar length comes from the denominator at 13
                                                                                                        ' pixels per character; for q = "x+1", k is 44, so
                                                                                                        ' the bar spans from 5 to 57 pixels into the
                                                                                                        ' fraction, 13 pixels below yy.
                                                                                                        k = q.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b,
                                                                                                                     xx + i + 5,
                                                                                                                     25 + yy - 12,
                                                                                                                     xx + i + k + 13,
                                                                                                                     25 + yy - 12
                                                                                                                     )
                                                                                                        ' The pen moves past the bar by k + 12, 56 pixels
                                                                                                        ' for q = "x+1", and j grows by the denominator
                                                                                                        ' length plus one, here 4.
                                                                                                        i = i + k + 7 + 5
                                                                                                        j = j + q.ToString.Length + 1

                                                                                                    Else

                                                                                                        ' With the numerator at least as long, f shifts the
                                                                                                        ' denominator instead, by 7 pixels per character of
                                                                                                        ' difference; for p = "12" and q = "3", f is 7.
                                                                                                        f = (p.ToString.Length - q.ToString.Length) * 7

                                                                                                        j1 = xx + i + 5
                                                                                                        j2 = 0
                                                                                                        j3 = 0
                                                                                                        j4 = 0
                                                                                                        j5 = 0
                                                                                                        j6 = 0
                                                                                                        For j7 = 0 To p.Length - 1
                                                                                                            ' In this layout j3 marks the overline start, 20
                                                                                                            ' pixels after the root sign, and j2 and j4 record
                                                                                                            ' that a root is present so the bar widens by 6 and
                                                                                                            ' the denominator shifts right by 2.
                                                                                                            If p.Substring(j7, 1) = "√" Then
                                                                                                                g.DrawString("√", fnt, Brushes.Black, j1, yy - 12)
                                                                                                                j3 = j1 + 15 + 5
                                                                                                                j1 = j1 + 15 + 2
                                                                                                                j2 = 6
                                                                                                                j4 = 2
                                                                                                            Else
                                                                                                                If p.Substring(j7, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fnt, Brushes.Black, j1, yy - 14)
                                                                                                                    g.DrawString("-", fnt, Brushes.Black, j1, yy - 4)
                                                                                                                    j1 = j1 + 14
                                                                                                                Else
                                                                                                                    If p.Substring(j7, 1) = "^" Then
                                                                                                                        g.DrawString("2", fntt, Brushes.Black, j1 + 4, yy - 12)
                                                                                                                        j1 = j1 + 10
                                                                                                                    Else
                                                                                                                        If p.Substring(j7, 1) = "~" Then
                                                                                                                            g.DrawString("3", fntt, Brushes.Black, j1 + 4, yy - 12)
                                                                                                                            j1 = j1 + 10
                                                                                                                        Else
                                                                                                                            If p.Substring(j7, 1) >= "a" And p.Substring(j7, 1) <= "z" Then
                                                                                                                                ' Numerator letters here are drawn 17 pixels above
                                                                                                                                ' yy, 5 above the other numerator glyphs; the
                                                                                                                                ' shorter-numerator layout draws them 15 above.
                                                                                                                                g.DrawString(p.Substring(j7, 1), fntcc, Brushes.Black, j1, yy - 12 - 5)
                                                                                                                            Else
                                                                                                                                g.DrawString(p.Substring(j7, 1), fnt, Brushes.Black, j1, yy - 12)
                                                                                                                            End If
                                                                                                                            j1 = j1 + 14
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' After a root sign, each "+" or "-" sets j6 to 5
                                                                                                                ' pixels into that sign, so j6 ends up at the last
                                                                                                                ' such sign in the numerator.
                                                                                                                If j2 = 6 Then
                                                                                                                    If p.Substring(j7, 1) = "+" Or p.Substring(j7, 1) = "-" Then
                                                                                                                        j6 = j1 + 5 - 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' The overline stops at j6 when a sign follows the
                                                                                                        ' root, else 5 pixels past the numerator end. For
                                                                                                        ' "√2+1" with the root at x, "2" ends at x + 31, "+"
                                                                                                        ' sets j6 to x + 36 and "1" ends at x + 59, so the
                                                                                                        ' line runs x + 20 to x + 36, over the 2.
                                                                                                        If j2 = 6 Then
                                                                                                            j5 = j1 + 5
                                                                                                            If j5 > j6 And j6 > 0 Then
                                                                                                                g.DrawLine(pen1b, j3, yy - 11, j6, yy - 11)
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, j3, yy - 11, j5, yy - 11)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Denominator glyphs follow the same height rules as
                                                                                                        ' the other layout but are moved right by the
                                                                                                        ' centering shift f and, when the numerator holds a
                                                                                                        ' root, by the 2 extra pixels in j4.
                                                                                                        For j7 = 0 To q.Length - 1
                                                                                                            If q.Substring(j7, 1) >= "a" And q.Substring(j7, 1) <= "z" Then
                                                                                                                g.DrawString(q.Substring(j7, 1),
                                                                                                                             fntcc,
                                                                                                                             Brushes.Black,
                                                                                                                             xx + i + 5 +
                                                                                                                             f + j4 +
                                                                                                                             15 * j7,
                                                                                                                             23 + yy - 12 - 5 + 2
                                                                                                                             )
                                                                                                            Else
                                                                                                                If q.Substring(j7, 1) = "^" Then
                                                                                                                    g.DrawString("2",
                                                                                                                                 fntt,
                                                                                                                                 Brushes.Black,
                                                                                                                                 xx + i + 5 +
                                                                                                                                 f + j4 +
                                                                                                                                 15 *
                                                                                                                                 j7,
                                                                                                                                 23 + yy - 12 + 2
                                                                                                                                 )
                                                                                                                ElseIf q.Substring(j7, 1) = "~" Then
                                                                                                                    g.DrawString("3",
                                                                                                                                 fntt,
                                                                                                                                 Brushes.Black,
                                                                                                                                 xx + i + 5 +
                                                                                                                                 f + j4 +
                                                                                                                                 15 *
                                                                                                                                 j7,
                                                                                                                                 23 + yy - 12 + 2
                                                                                                                                 )
                                                                                                                Else
                                                                                                                    If q.Substring(j7, 1) = "ß" Then
                                                                                                                        g.DrawString("√",
                                                                                                                                     fnt,
                                                                                                                                     Brushes.Black,
                                                                                                                                     xx + i + 5 +
                                                                                                                                     f + j4 +
                                                                                                                                     15 * j7,
                                                                                                                                     23 + yy - 8
                                                                                                                                     )
                                                                                                                        jj1 = True
                                                                                                                        g.DrawLine(pen1b,
                                                                                                                                     xx + i + 15 + f + j4 + 15 * (j7 + 1),
                                                                                                                                     25 + yy - 9,
                                                                                                                                     xx + i + 15 + f + j4 + 15 * (j7 + 1) + 10,
                                                                                                                                     25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If q.Substring(j7, 1) = "á" Then
                                                                                                                            g.DrawString("√",
                                                                                                                                         fnt,
                                                                                                                                         Brushes.Black,
                                                                                                                                         xx + i + 5 +
                                                                                                                                         f + j4 +
                                                                                                                                         15 * j7,
                                                                                                                                         23 + yy - 8
                                                                                                                                         )
                                                                                                                            jj1 = True
                                                                                                                            g.DrawLine(pen1b,
                                                                                                                                         xx + i + 15 + f + j4 + 15 * (j7 + 1),
                                                                                                                                         25 + yy - 9,
                                                                                                                                         xx + i + 15 + f + j4 + 15 * (j7 + 1) + 25,
                                                                                                                                         25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If jj1 = False Then
                                                                                                                                g.DrawString(q.Substring(j7, 1),
                                                                                                                                             fnt,
                                                                                                                                             Brushes.Black,
                                                                                                                                             xx + i + 5 +
                                                                                                                                             f + j4 +
                                                                                                                                             15 * j7,
                                                                                                                                             23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(q.Substring(j7, 1),
                                                                                                                                             fnt,
                                                                                                                                             Brushes.Black,
                                                                                                                                             xx + i + 5 +
                                                                                                                                             f + j4 +
                                                                                                                                             15 * j7,
                                                                                                                                             23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' Here the bar follows the numerator at 14 pixels
                                                                                                        ' per character plus the root allowance; for p =
                                                                                                        ' "12" and q = "3", k is 33 and the bar runs from 5
                                                                                                        ' to 40 pixels into the fraction.
                                                                                                        k = p.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b,
                                                                                                                     xx + i + 5,
                                                                                                                     25 + yy - 12,
                                                                                                                     xx + i + k + 7 + j2,
                                                                                                                     25 + yy - 12)
                                                                                                        ' The advance equals the bar's end, k + 7 + j2, so
                                                                                                        ' the next item starts right after the bar: 40
                                                                                                        ' pixels for "12" over "3", and j grows by the
                                                                                                        ' numerator length plus one.
                                                                                                        i = i + k + 7 + 5 + j2 - 5
                                                                                                        j = j + p.ToString.Length + 1

                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Any character no branch above claims, spaces
                                                                                            ' included, is drawn as is with fnt and then sized
                                                                                            ' by its Shift_JIS byte count.
                                                                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                                                                                            ' A single-byte character takes 14 pixels and one
                                                                                            ' unit of j; a double-byte one takes 28 pixels and
                                                                                            ' two units, except "°", which is drawn 12 pixels
                                                                                            ' wide but still counts two units.
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                i = i + 14
                                                                                                j = j + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    i = i + 12
                                                                                                Else
                                                                                                    i = i + 28
                                                                                                End If
                                                                                                j = j + 2
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The limit is checked after the item is drawn, so a wide fraction or segment that
            ' crosses it stays on the current line and the break comes after it; marker passes
            ' that draw nothing still run this check.
            If j >= su * 2 Or i > 27 * su Then
                ' st still begins with the character just handled, so Mid(st, 2, 1) is the next
                ' character; a comma or full stop there is drawn at the end of the line being
                ' closed rather than opening the new one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or
                                      Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    ' One space is appended and the current character removed here; the pass-end
                    ' removal then drops the punctuation, so both are consumed while st stays long
                    ' enough for the remaining passes.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                k1 = i
                j = 0
                ' Wrapping moves down by yi (40 pixels) and back to xx, with i and j reset so the
                ' new line gets the full su-based limits.
                yy = yy + yi
                i = 0
            End If
            ' Dropping the leading character here, after the wrap check, keeps the punctuation
            ' test looking at the character after the one just drawn.
            st = st.Remove(0, 1)
        Next
        ' The scratch graphics and bitmap are released once the loop ends; each bracket copy has
        ' already been drawn through g, so nothing later depends on them.
        c_g.Dispose()
        c_bmp.Dispose()
    End Sub
End Class
