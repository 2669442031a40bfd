''' <summary>
''' Runs a fixed three-problem word-problem exercise in a form. Button1_Click plays each problem by
''' showing its text and data, then domande asks a scripted chain of questions through
''' ControllaRisposta. ControllaRisposta loops on an InputBox until an accepted answer, a mode
''' command or three wrong tries. All problem data come from the flat list paroleProblema1, read at
''' offset giri (0, 20, 40) plus a fixed slot, while problema (0–2) indexes the three short word
''' lists, and both advance together after each problem. Score, error counts and the demo and help
''' flags are form fields shared by every question, and Load sets web to 1, so Button2 must be
''' clicked before the start button appears.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Holds three 20-entry blocks, one per problem (slots 0-19, 20-39, 40-59), then operation
    ''' names at 60-62 and the expected operator answers "-", "x", "+" at 63-65. Within a block, 0-8
    ''' are the schema lines, 9 is total boxes minus empty boxes, 10 is that times the per-box
    ''' count, 11 adds the given items, 12 is the expression, 13-15 are the operand pairs for the
    ''' operation questions and 16-19 are single operands. For block 0 that gives 18-10=8, 8*10=80
    ''' and 80+200=280.
    ''' </summary>
    Dim paroleProblema1 As New List(Of String) From {"x   PALLINE ", "y   PALLINE ROSSE", "200   PALLINE VERDI", "y    PALLINE ROSSE", "10    PALLINE ROSSE / SCATOLA", "z   SCATOLE (piene)", "z   SCATOLE PIENE", "10   SCATOLE VUOTE", "18  SCATOLE", "8", "80", "280", "x=((18-10)*10)+200", "18 e 10", "8 e 10", "200 e 80", "18", "10", "10", "200", "x   LATTINE  ", "y   LATTINE ROSSE", "150   LATTINE VERDI", "y   LATTINE ROSSE", "10   LATTINE ROSSE / CONFEZIONE", "z   CONFEZIONI (piene) ", "z   CONFEZIONI PIENE ", "20   CONFEZIONI VUOTE", "40   CONFEZIONI", "20", "200", "350", "x=((40-20)*10)+150", "40 e 20", "20 e 10", "200 e 150", "40", "20", "10", "150", "x   BAMBOLE", "y   BAMBOLE GRANDI", "60  BAMBOLE PICCOLE", "y   BAMBOLE GRANDI", "10   BAMBOLE GRANDI / SCATOLA", "z   SCATOLE (piene)", "z   SCATOLE PIENE", "17   SCATOLE VUOTE", "47   SCATOLE", "30", "300", "360", "x=((47-17)*10)+60", "47 e 17", "30 e 10", "300 e 60", "47", "17", "10", "60", "SOTTRAZIONE", "MOLTIPLICAZIONE", "ADDIZIONE", "-", "x", "+"}
    ''' <summary>
    ''' These three lists are indexed by problema, so each must keep one entry per block of
    ''' paroleProblema1, in the same order.
    ''' </summary>
    Dim parolaICS As New List(Of String) From {"PALLINE", "LATTINE", "BAMBOLE"}
    Dim parolaiPSILON As New List(Of String) From {"PALLINE ROSSE", "LATTINE ROSSE", "BAMBOLE GRANDI"}
    Dim parolaZETA As New List(Of String) From {"SCATOLE (piene)", "CONFEZIONI (piene)", "SCATOLE (piene)"}
    Dim questoProb As String
    Dim DATIPRO As String
    Dim unicosCHEMI As String
    Dim NUMZ As String
    Dim testopro As String
    ''' <summary>
    ''' Zero-based problem counter; Button1_Click ends the program once it passes 2.
    ''' </summary>
    Dim problema As Integer = 0
    Dim completo As String
    ''' <summary>
    ''' Offset into paroleProblema1 for the current problem; it grows by 20 in the same pass that
    ''' problema grows by 1, so it equals 20 * problema at the start of each round.
    ''' </summary>
    Dim giri As Integer = 0
    Dim testoProblema As String
    Dim NumLista As Integer
    Dim NONSCRIVO As String
    ''' <summary>
    ''' Field initializers run in declaration order, so these reads work only because
    ''' paroleProblema1 is declared and filled above them.
    ''' </summary>
    Dim parolaUno As String = paroleProblema1(0)
    Dim parolaDue As String = paroleProblema1(1)
    Dim parolaTre As String = paroleProblema1(2)
    Dim parolaQua As String = paroleProblema1(3)
    Dim parolaCin As String = paroleProblema1(4)
    Dim parolaSEI As String = paroleProblema1(5)
    Dim parolaSETTE As String = paroleProblema1(6)
    Dim parolaOTTO As String = paroleProblema1(7)
    Dim parolaNOVE As String = paroleProblema1(8)
    Dim parolaAssegnata As String = parolaCin
    Dim parolaChiave As String = " "
    Dim POSIZIONEdiy As String = "lab1"
    Dim parolaSEGNO1 As String = "PER"
    Dim NARCISIVA As Integer
    Dim problemUno As String
    Dim problemDue As String
    Dim problemTre As String
    Dim problemQUa As String
    Dim comunicazione As String
    Dim parolaSEGNO2 As String = "più"
    Dim OPERAZIONE1 As String = "MOLTIPLICAZIONE"
    Dim OPERAZIONE2 As String = "ADDIZIONE"
    Dim saltaDomande As String = "vero"
    ''' <summary>
    ''' While this is 1, each pass of ControllaRisposta switches demo mode (prova) back on, and only
    ''' the answer NO sets it to 0.
    ''' </summary>
    Dim web As Integer
    Dim inversoSegno1 As String = ":"
    Dim inversoSegno2 As String = "-"
    Dim SEGNOuGUALE As String = "="
    Dim giusto3 As String
    ''' <summary>
    ''' Expected answer for the current question; domande sets it before each ControllaRisposta
    ''' call, and ControllaRisposta upper-cases it.
    ''' </summary>
    Dim giusto As String
    Dim giusto2 As String
    ''' <summary>
    ''' Help flag: when 1, the correct answer is shown and a correct reply earns only 2 points.
    ''' </summary>
    Dim AIUTO As Integer
    Dim assegno As Integer
    Dim PUNTI As Integer
    Dim risposta As String
    Dim NumeroEstratto2 As Integer
    Dim NumeroEstratto As Integer
    Dim NumeroEstratto3 As Integer
    Dim numy As Integer
    Dim numx As Integer
    Dim quesito As String
    Dim NomeUtente As Integer
    ''' <summary>
    ''' Total wrong answers over the session, while ERRORElocale counts misses on the current
    ''' question only.
    ''' </summary>
    Dim ERRORE As Integer
    Dim ERRORElocale As Integer
    Dim dom As Integer
    Dim numLab1 As Integer
    Dim numLab3 As Integer
    Dim numLab5 As Integer
    Dim numLab9 As Integer
    Dim numLab11 As Integer
    Dim numLab13 As Integer
    Dim prova As Integer
    Dim numProblema As String = "PROBLEMA NUMERO 1"
    Dim titolo As String = "DOMANDA FINALE DEL PROBLEMA: "
    Dim OPERAZIONI As String = " In questo problema ci sono una "
    Dim oraInizio As Integer
    Dim oraFine As Integer
    Dim oraDiff As Integer
    Dim problemi As Integer = 0
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set to 1 before the test, so the web = 0 branch does not run here and the form opens
        ' showing the Button2 notice; prova = 1 starts ControllaRisposta in demo mode.
        web = 1
        If web = 0 Then
            Button2.Visible = False
        End If
        If web = 1 Then
            Button1.Visible = False
            Label9.Visible = False
            prova = 1
            Button2.Text = " QUESTO SOFTWARE E' IN FORMA" & vbCrLf & " DEMO " & vbCrLf & "PER AVERE IL SW INTERATTIVO CONTATTARE" & vbCrLf & " PRISALIX DORTELOR" & vbCrLf & "contatti@didattica.example" & vbCrLf & "IN QUESTA FORMA E' COMUNQUE " & vbCrLf & "ESPLORABILE" & vbCrLf & "E ANCHE UTILIZZABILE NELLA LEZIONE" & vbCrLf & "CON LIM O PROIETTORE"
        End If
        Label9.Text = "Caro Prisalix nelle tue lezioni mi è piaciuto imparare a usare " & vbCrLf & vbCrLf & "meglio il computer, a fare gli slash e le virgole. Ho imparato " & vbCrLf & vbCrLf & "a fare le divisioni e a capire come si usa la x incognita." & vbCrLf & vbCrLf & "(classe 2 elementare)"
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Each pass plays one whole problem; the loop is left only through End, after the third
        ' problem or when ControllaRisposta receives C.
        Do

            Label9.Visible = False
            Label4.Visible = False
            Label2.Visible = True
            questoProb = "Problema n. " & problema + 1
            ' With giri = 0 this builds the text from 200 green items, 18 boxes, 10 per box and 10
            ' empty boxes.
            testopro = "La fabbrica ha prodotto  " & paroleProblema1(2 + giri) & "   e deve inoltre riempire in tutto " & vbCrLf & paroleProblema1(8 + giri) & " con " & paroleProblema1(4 + giri) & "." & vbCrLf & " Ha ancora   " & paroleProblema1(7 + giri) & " da riempire con " & parolaiPSILON(problema) & vbCrLf & ".     Numero di " & parolaICS(problema) & " prodotte in tutto?"
            DATIPRO = "                      DATI DEL PROBLEMA" & vbCrLf _
            & paroleProblema1(8 + giri) & "   ( da riempire con  " & parolaiPSILON(problema) & ")" & vbCrLf _
            & paroleProblema1(7 + giri) & "   ( da riempire con  " & parolaiPSILON(problema) & ")" & vbCrLf _
            & paroleProblema1(4 + giri) & vbCrLf _
            & paroleProblema1(2 + giri) & vbCrLf _
            & paroleProblema1(0 + giri)
            Label2.Text = questoProb & vbCrLf & vbCrLf & testopro & vbCrLf & DATIPRO
            Label3.Visible = False
            Button1.Visible = False
            ' The returned text is not used; the InputBox only pauses until the text has been
            ' read.
            risposta = InputBox(" LEGGI IL TESTO DEL PROBLEMA" & vbCrLf & vbCrLf & " CLICCA", "", "NON SCRIVERE", Me.Left + Me.Width / 3 + 250, Me.Top + 400)

            Label2.Visible = False
            lbSchema2.Visible = True
            lbSchema1.Visible = True
            lbSchema3.Visible = True
            ' Puts slots 0-8 into the three schema labels, three lines each; domande later
            ' rewrites these labels with the solved numbers in front.
            lbSchema1.Text = paroleProblema1(0 + giri) & vbCrLf & paroleProblema1(1 + giri) & vbCrLf & paroleProblema1(2 + giri)
            lbSchema2.Text = paroleProblema1(3 + giri) & vbCrLf & paroleProblema1(4 + giri) & vbCrLf & paroleProblema1(5 + giri)
            lbSchema3.Text = paroleProblema1(6 + giri) & vbCrLf & paroleProblema1(7 + giri) & vbCrLf & paroleProblema1(8 + giri)
            ' Captures the unsolved schema before domande fills it in, for the top-down summary
            ' shown after the problem.
            unicosCHEMI = vbCrLf & vbCrLf & lbSchema1.Text
            unicosCHEMI = unicosCHEMI & vbCrLf & vbCrLf & lbSchema2.Text
            unicosCHEMI = unicosCHEMI & vbCrLf & vbCrLf & lbSchema3.Text

            Label3.Visible = True

            Label7.Visible = True
            Label6.Visible = True
            Label4.Visible = True
            Button1.Visible = False
            Label3.Text = titolo & vbCrLf & "NUMERO TOTALE DI " & parolaICS(problema) & "?"
            Label4.Visible = False
            ' Returns only after all nine questions of this problem are answered or skipped; giri
            ' must not change before then, since every slot it reads is offset by giri.
            domande()
            problema = problema + 1
            Label7.Visible = False
            MsgBox("fine del problema")
            pulisci()
            Label3.Visible = False
            Label2.Visible = False
            Label1.Visible = False
            Label4.Visible = False
            Label8.Visible = True
            ' Label2 was only hidden, not cleared, so this copies the problem text and data into
            ' the summary.
            Label8.Text = Label2.Text
            Label8.Text &= vbCrLf & vbCrLf & " PERCORSO DEL RAGIONAMENTO RISOLUTIVO  TOP DOWN" & unicosCHEMI

            Label8.Text &= vbCrLf & "                      ESPRESSIONE " & paroleProblema1(12 + giri)
            ' Moves to the next 20-entry block; with problema already incremented, both now point
            ' at the next problem.
            giri = giri + 20
            risposta = InputBox(" Ecco il problema completo" & vbCrLf & vbCrLf & "ALTRO PROBLEMA CLICCA", "", "NON SCRIVERE", Me.Left + Me.Width / 3 + 250, Me.Top + 400)

            ' After the third problem problema is 3, so the program ends here instead of looping
            ' again.
            If problema > 2 Then
                Label8.Visible = False
                Label9.Visible = True
                MsgBox("FINE DEL LAVORO: ARRIVEDERCI ")
                End
            End If
            Label3.Visible = True
            Label1.Visible = True
            Label2.Visible = True
            Label4.Visible = True
            Label8.Visible = False

        Loop
    End Sub
    ''' <summary>
    ''' Asks nine questions in the order of the solution: the operation on total and empty boxes,
    ''' its result, the full-box count, the multiplication operator, its product, the y count, the
    ''' addition operator, the x total, then the expression twice. After the full-box, y and x
    ''' answers it writes that number into the matching schema label.
    ''' </summary>
    Sub domande()
        giusto = paroleProblema1(63)
        quesito = "operazione con " & paroleProblema1(13 + giri) & vbCrLf & "(+ - x : ) ?"
        ControllaRisposta()
        giusto = paroleProblema1(9 + giri)
        ' For block 0 the question shows "18-10" and the expected answer is slot 9, "8".
        quesito = "risultato di " + paroleProblema1(16 + giri) + paroleProblema1(63) & paroleProblema1(17 + giri)
        ControllaRisposta()
        lbSchema3.Text = paroleProblema1(9 + giri) & "  " & paroleProblema1(6 + giri) & vbCrLf & paroleProblema1(7 + giri) & vbCrLf & paroleProblema1(8 + giri)
        giusto = paroleProblema1(9 + giri)
        ' Saves the full-box count so the multiplication question and the schema can still use it
        ' after giusto is reassigned.
        NUMZ = giusto
        quesito = "NUMERO DI  " & parolaZETA(problema)
        ControllaRisposta()
        lbSchema2.Text = "  " & paroleProblema1(3 + giri) & vbCrLf & paroleProblema1(4 + giri) & vbCrLf & giusto & " " & paroleProblema1(5 + giri)
        giusto = paroleProblema1(64)
        quesito = "operazione con " & paroleProblema1(14 + giri) & vbCrLf & "(+ - x : ) ? "
        ControllaRisposta()
        giusto = paroleProblema1(10 + giri)
        ' Block 0 gives "10x8" with expected answer "80". ControllaRisposta upper-cases both the
        ' expected operator "x" and the reply, so either case is accepted.
        quesito = "risultato di " + paroleProblema1(18 + giri) + paroleProblema1(64) & NUMZ

        ControllaRisposta()
        lbSchema2.Text = giusto & "  " & paroleProblema1(3 + giri) & vbCrLf & paroleProblema1(4 + giri) & vbCrLf & NUMZ & "  " & paroleProblema1(5 + giri)
        giusto = paroleProblema1(10 + giri)
        ' numy and numx are Integers, so these assignments convert the numeric strings implicitly.
        numy = giusto
        quesito = "NUMERO DI y " & parolaiPSILON(problema)
        ControllaRisposta()

        lbSchema1.Text = paroleProblema1(0 + giri) & vbCrLf & paroleProblema1(10 + giri) & "  " & paroleProblema1(1 + giri) & vbCrLf & paroleProblema1(2 + giri)

        giusto = paroleProblema1(65)
        quesito = "operazione con " & paroleProblema1(15 + giri) & vbCrLf & "(+ - x : ) ? "
        ControllaRisposta()
        giusto = paroleProblema1(11 + giri)
        numx = giusto
        quesito = "NUMERO DI  x   " & parolaICS(problema)
        ControllaRisposta()

        lbSchema1.Text = numx & "    " & paroleProblema1(0 + giri) & vbCrLf & paroleProblema1(10 + giri) & "  " & paroleProblema1(1 + giri) & vbCrLf & "  " & paroleProblema1(2 + giri)

        ' The expected expression is upper-cased, so the leading x may be typed in either case,
        ' but the rest must match character for character, with no spaces.
        giusto = paroleProblema1(12 + giri)
        quesito = "copia l'espressione   " & paroleProblema1(12 + giri)
        ControllaRisposta()
        giusto = paroleProblema1(12 + giri)
        quesito = "GIUSTO ! Prova a riscrivere l'espressione   "

        ControllaRisposta()
    End Sub

    ''' <summary>
    ''' Shows quesito and reads replies until one matches giusto, a command changes mode, or three
    ''' misses occur, updating PUNTI, ERRORE and the labels. C ends the program, PROVA and AIUTO
    ''' switch modes, and N and NO leave them, with NO also clearing web.
    ''' </summary>
    Private Sub ControllaRisposta()

100:    Label7.BackColor = Color.Azure
        Label4.Visible = False
        Label1.Visible = True
        Label6.Visible = True
        Label7.Visible = True
        Label6.Text = " PUNTI " & PUNTI & "     ERRORI N. " & ERRORE
        Label5.Visible = False
        ' Counts questions shown across all problems; it is never reset between problems.
        dom = dom + 1
        giusto = giusto.ToUpper()
' The mode commands jump here with GoTo L0, re-entering the outer loop so the labels are rebuilt
' for the new mode before the question is asked again.
L0:
        Do
110:        Label1.Text = "DOMANDE N. " & dom
            If prova = 1 Then
                Label5.Text = " MODALITA' DEMO:" & vbCrLf & " RISPOSTA GIUSTA" & vbCrLf & " -->" & giusto & vbCrLf & " Leggi e batti invio o clic"
            End If
            If AIUTO = 1 Then
                Label5.Text = " MODALITA' AIUTO: " & "RISPOSTA GIUSTA --> " & giusto & vbCrLf & "COPIA LA RISPOSTA      " _
                & "ERRORI N. " & ERRORE
            End If

            quesito = quesito.ToUpper()
            If NONSCRIVO = 1 Then
                Label5.Visible = False
            End If
            If assegno = 1 Then
                Label7.Text = " batti solo invio "
            End If
            Label7.Text = " Per modalità DEMO scrivi 'PROVA'" & vbCrLf & " per aiuto scrivi 'AIUTO' " & vbCrLf & "Ecco la domanda: " & vbCrLf + vbCrLf + quesito.ToUpper & vbCrLf + vbCrLf + "PER USCIRE SCRIVI C"
            If prova = 1 Then
                Label7.Text = " Per USCIRE dalla DEMO scrivi 'N'" & vbCrLf & "Ecco la domanda: " & vbCrLf + vbCrLf + quesito.ToUpper & vbCrLf + vbCrLf + "PER USCIRE SCRIVI C"
            End If
            If AIUTO = 1 Then
                Label7.Text = " Per USCIRE da AIUTO scrivi 'N'" & vbCrLf & "Ecco la domanda: " & vbCrLf & quesito.ToUpper & vbCrLf & "la risposta giusta è --> " & giusto & vbCrLf & "PER USCIRE SCRIVI C"
            End If

            ' While web is 1 this sets prova back to 1 on every pass, so N alone cannot leave demo
            ' mode; NO can, because it also sets web to 0.
            If web = 1 Then
                Label7.BackColor = Color.AliceBlue
                Label7.Text = " DEMO: CLICCA PER CONTINUARE " & vbCrLf & "Ecco la domanda: " & vbCrLf + vbCrLf + quesito.ToUpper & vbCrLf + vbCrLf + "Ecco la risposta: " & vbCrLf & giusto & vbCrLf & "PER USCIRE SCRIVI C"
                prova = 1
                Label6.Visible = False
            End If
            Do
120:            risposta = InputBox(" ECCO LA DOMANDA -->" & vbCrLf & vbCrLf & quesito & vbCrLf & vbCrLf & "SCRIVI  C  PER USCIRE", "domanda n. " & dom, "Scrivi qui", Me.Left + Me.Width / 3 + 250, Me.Top + 400)
                risposta = risposta.ToUpper()

                ' From here on, a runtime error sends control back to L0, and the question is
                ' shown again.
                On Error GoTo L0


                ' InputBox returns an empty string on Cancel or an empty entry, so that case
                ' re-asks without scoring.
                If risposta = "" Then
                    Continue Do
                End If
                If risposta = "C" Then
                    End
                End If
                If risposta = "PROVA" Then
                    prova = 1
                    AIUTO = 0
                    Label5.Visible = True
                End If
                If risposta = "N" Then
                    prova = 0
                    AIUTO = 0
                    parolaChiave = ""
                    GoTo L0
                End If
                If risposta = "AIUTO" Then
                    AIUTO = 1
                    prova = 0
                    GoTo L0
                End If
                If risposta = "NO" Then
                    prova = 0
                    AIUTO = 0
                    parolaChiave = ""
                    web = 0
                    GoTo L0
                End If
                ' In demo mode any other reply, PROVA included, leaves without checking or
                ' scoring, so the question counts as passed.
                If prova = 1 Then
                    Exit Sub
                End If
                If risposta = giusto Or risposta = giusto2 Or risposta = giusto3 Then
                    ' A short busy-wait before returning.
                    Dim contatore As Integer = 0
                    Do
                        contatore = contatore + 1
                    Loop Until contatore > 15000
                    ' In help mode a correct answer earns 2 points and ERRORElocale is not reset.
                    If AIUTO = 1 Then
                        PUNTI = PUNTI + 2
                        Exit Sub
                    End If
                    ERRORElocale = 0
                    PUNTI = PUNTI + 10
                    Label7.Visible = False
                    Exit Sub

                Else
                    ' Each miss costs 10 points. Three misses on one question give -10, -10, then
                    ' -10 plus the extra -10, so -40 in all, and the question is then skipped.
                    ERRORE += 1
                    PUNTI = PUNTI - 10
                    ERRORElocale += 1
                    Label4.BackColor = Color.Azure
                    Label6.Text = " PUNTI " & PUNTI & "     ERRORI N. " & ERRORE
                    Label4.Text = "Riprova"
                    Label7.BackColor = Color.Red
                    Label7.Text &= vbCrLf & "TUA RISPOSTA NON VALIDA -->  " & risposta & vbCrLf & "Prova ancora."
                    ' From the second miss on the same question, the correct answer is shown next
                    ' to the reply.
                    If ERRORElocale > 1 Then
                        Label7.Text = "No, prova ancora. ERRORI " & ERRORE _
                        & vbCrLf & " giusto " & vbCrLf & giusto _
                        & vbCrLf & " TUA RISPOSTA " & vbCrLf & risposta

                    End If
                    If ERRORElocale > 2 Then
                        PUNTI = PUNTI - 10
                        ERRORElocale = 0
                        Exit Sub
                    End If


                End If
            Loop
        Loop
    End Sub

    ''' <summary>
    ''' Hides the schema and question-feedback labels between problems; Button1_Click then shows
    ''' again only the labels it needs.
    ''' </summary>
    Sub pulisci()
        lbSchema1.Visible = False
        lbSchema2.Visible = False
        lbSchema3.Visible = False

        Label4.Visible = False
        Label5.Visible = False
        Label7.Visible = False
        Label6.Visible = False

        Button1.Visible = False
    End Sub
    ''' <summary>
    ''' Shows the closing message and the exit button.
    ''' </summary>
    Sub FINE()
        Label9.Visible = True
        btnEsco.Visible = True
    End Sub
    Private Sub btnEsco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEsco.Click
        End
    End Sub

    ''' <summary>
    ''' Closes the demo notice and reveals the start button, which Load left hidden.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Button2.Visible = False
        Label9.Visible = True
        Button1.Visible = True
    End Sub

End Class
