''' <summary>
''' Drives a real Form1 through its own handlers. A Timer keeps ticking inside the modal loops of
''' InputBox and MsgBox, so it answers each dialog with what the test's function returns; the
''' function throws Fermo to stop the walk before the program can reach End.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Thrown only by a test's answer function; it propagates out of the Tick handler and the
    ''' dialog's modal loop up to the Button1 click that Guida wraps in Assert.Throws, so the walk
    ''' ends there.
    ''' </summary>
    Private Class Fermo
        Inherits Exception
    End Class

    Private ReadOnly f As New _3_operazionTerzo.Form1()
    ''' <summary>
    ''' The timer ticks every 20 ms but runs only once Guida starts it, so tests that never call
    ''' Guida get no automatic answers.
    ''' </summary>
    Private ReadOnly orologio As New Timer With {.Interval = 20}
    ''' <summary>
    ''' Holds every dialog already answered, so a dialog still visible on a later tick is skipped
    ''' rather than answered twice.
    ''' </summary>
    Private ReadOnly risposte As New HashSet(Of Form)

    Public Sub New()
        ' Showing the form runs its Load handler, which sets up the initial visibility that the
        ' first test checks.
        f.Show()
    End Sub

    Private Function Testo(nome As String) As String
        Return f.Controls(nome).Text
    End Function

    Private Function Visibile(nome As String) As Boolean
        Return f.Controls(nome).Visible
    End Function

    Private Sub Clicca(nome As String)
        CType(f.Controls(nome), Button).PerformClick()
    End Sub

    ''' <summary>Dismisses the notice, then clicks Button1 and answers every dialog with risponde(dialog).</summary>
    Private Sub Guida(risponde As Func(Of Form, String))
        AddHandler orologio.Tick,
            Sub()
                ' Picks the first visible form, other than the main one, that has not been
                ' answered yet; if there is none, the tick does nothing.
                Dim d = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x IsNot f AndAlso x.Visible AndAlso Not risposte.Contains(x))
                If d Is Nothing Then Return
                risposte.Add(d)
                Dim r = risponde(d)
                ' The answer goes into every TextBox on the dialog. A dialog without a TextBox
                ' only gets its AcceptButton clicked.
                For Each c As Control In d.Controls
                    If TypeOf c Is TextBox Then c.Text = r
                Next
                d.AcceptButton.PerformClick()
            End Sub
        ' Button1 stays hidden until Button2 dismisses the notice, as the second test checks.
        Clicca("Button2")
        orologio.Start()
        ' This click blocks inside the first dialog's modal loop. The ticks answer each dialog
        ' from there, and control returns only when the answer function throws Fermo.
        Assert.Throws(Of Fermo)(Sub() Clicca("Button1"))
    End Sub

    ''' <summary>True for the InputBoxes that ControllaRisposta opens, titled "domanda n. ".</summary>
    Private Shared Function EDomanda(d As Form) As Boolean
        ' The title separates questions from the other dialogs that also have a TextBox, which the
        ' demo uses as pauses.
        Return d.Text.StartsWith("domanda n. ")
    End Function

    ''' <summary>The question's own text, as the InputBox shows it.</summary>
    Private Shared Function Domanda(d As Form) As String
        Return d.Controls.OfType(Of Label)().First().Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        orologio.Dispose()
        ' The forms are copied to a list first, because disposing them changes OpenForms during
        ' the loop.
        For Each d In Application.OpenForms.Cast(Of Form).ToList()
            d.Dispose()
        Next
        ' Drains what the dialog left behind when Fermo broke its modal loop; otherwise the next
        ' test's first InputBox returns at once.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub LoadShowsTheDemoNoticeAndHidesButton1()
        Assert.True(Visibile("Button2"))
        Assert.Contains("DEMO", Testo("Button2"))
        Assert.False(Visibile("Button1"))
        Assert.False(Visibile("Label9"))
    End Sub

    <Fact>
    Public Sub Button2DismissesTheNoticeAndShowsButton1AndTheComment()
        Clicca("Button2")
        Assert.False(Visibile("Button2"))
        Assert.True(Visibile("Button1"))
        Assert.True(Visibile("Label9"))
        Assert.Contains("(classe 2 elementare)", Testo("Label9"))
    End Sub

    <Fact>
    Public Sub DemoWalksThroughTheThreeProblemsShowingEachAnswer()
        ' These are the expected answers to the first ten demo questions, each of which Label7
        ' must show while its question is open.
        Dim giuste = {"-", "8", "8", "X", "80", "80", "+", "280", "X=((18-10)*10)+200", "X=((18-10)*10)+200"}
        Dim pause As New List(Of String)
        Dim schema As String = Nothing
        Dim riassunto As String = Nothing
        Dim operazioni3 As New List(Of String)
        Dim domande = 0
        Guida(Function(d)
                  If EDomanda(d) Then
                      domande += 1
                      If domande <= 10 Then Assert.Contains("Ecco la risposta: " & vbCrLf & giuste(domande - 1) & vbCrLf, Testo("Label7"))
                      If domande = 1 Then schema = Testo("lbSchema1") & Testo("lbSchema2") & Testo("lbSchema3")
                      ' Questions after the twentieth belong to the third problem; only the
                      ' prompts that ask for an operation are collected.
                      If domande > 20 AndAlso Domanda(d).Contains("OPERAZIONE CON") Then operazioni3.Add(Domanda(d))
                      Assert.Contains(" PUNTI 0 ", Testo("Label6"))
                      ' In the demo any answer is accepted without scoring, so Label6 must stay at
                      ' " PUNTI 0 " for every question.
                      Return "QUALSIASI"
                  End If
                  ' A non-question dialog with a TextBox is a pause, and Label2 then shows the
                  ' current problem. The second pause is where Label8 holds the top-down summary.
                  If d.Controls.OfType(Of TextBox).Any() Then
                      pause.Add(Testo("Label2"))
                      If pause.Count = 2 Then riassunto = Testo("Label8")
                      Return ""
                  End If
                  ' The walk stops at the first plain dialog that appears while Label9 is visible.
                  If Visibile("Label9") Then Throw New Fermo()
                  Return ""
              End Function)
        Assert.Equal(30, domande)
        ' Each of the three problems has two pauses. Pauses 0, 2 and 4 open problems 1, 2 and 3,
        ' which is why those indexes are checked for SCATOLE, LATTINE and BAMBOLE.
        Assert.Equal(6, pause.Count)
        Assert.Contains("Problema n. 1", pause(0))
        Assert.Contains("DATI DEL PROBLEMA" & vbCrLf & "18  SCATOLE", pause(0))
        Assert.Contains("x   PALLINE ", schema)
        Assert.Contains("10   SCATOLE VUOTE", schema)
        Assert.Contains("PERCORSO DEL RAGIONAMENTO RISOLUTIVO  TOP DOWN", riassunto)
        Assert.EndsWith("ESPRESSIONE x=((18-10)*10)+200", riassunto)
        Assert.Contains("LATTINE", pause(2))
        Assert.Contains("BAMBOLE", pause(4))
        Assert.Equal(3, operazioni3.Count)
        Assert.Contains("OPERAZIONE CON 47 E 17", operazioni3(0))
        Assert.Contains("OPERAZIONE CON 30 E 10", operazioni3(1))
        Assert.Contains("OPERAZIONE CON 300 E 60", operazioni3(2))
        Assert.False(Visibile("Label8"))
    End Sub

    <Fact>
    Public Sub NoLeavesTheDemoAndRightAnswersScoreTenAndFillTheScheme()
        ' "NO" declines the demo, and the remaining ten strings are the right answers, with a
        ' lowercase x.
        Dim risposte1 As New Queue(Of String)({"NO", "-", "8", "8", "x", "80", "80", "+", "280", "x=((18-10)*10)+200", "x=((18-10)*10)+200"})
        Dim schema As String() = Nothing
        Guida(Function(d)
                  If Not EDomanda(d) Then
                      ' The scheme is read at the first non-question dialog after the last answer
                      ' is used.
                      If schema Is Nothing AndAlso risposte1.Count = 0 Then schema = {Testo("lbSchema1"), Testo("lbSchema2"), Testo("lbSchema3")}
                      Return ""
                  End If
                  If risposte1.Count = 0 Then Throw New Fermo()
                  Return risposte1.Dequeue()
              End Function)
        ' Ten right answers at 10 points each give 100.
        Assert.Equal(" PUNTI 100     ERRORI N. 0", Testo("Label6"))
        Assert.StartsWith("280    x   PALLINE ", schema(0))
        Assert.StartsWith("80  y    PALLINE ROSSE", schema(1))
        Assert.StartsWith("8  z   SCATOLE PIENE", schema(2))
    End Sub

    <Fact>
    Public Sub WrongAnswersCostTenThenShowTheAnswerAndTheThirdMovesOn()
        Dim visti As New List(Of String())
        Guida(Function(d)
                  If Not EDomanda(d) Then Return ""
                  visti.Add({d.Text, Testo("Label4"), Testo("Label7"), Testo("Label6")})
                  If visti.Count = 5 Then Throw New Fermo()
                  ' The answers are NO, then three wrong ones. visti(2) is taken after "5",
                  ' visti(3) after "6", and visti(4) after "7", when the walk has moved on to
                  ' domanda n. 2 with 3 errors and -40 points.
                  Return {"NO", "5", "6", "7"}(visti.Count - 1)
              End Function)
        Assert.Equal("domanda n. 1", visti(3)(0))
        Assert.Equal("Riprova", visti(2)(1))
        Assert.Contains("TUA RISPOSTA NON VALIDA -->  5", visti(2)(2))
        Assert.Equal(" PUNTI -10     ERRORI N. 1", visti(2)(3))
        Assert.StartsWith("No, prova ancora. ERRORI 2" & vbCrLf & " giusto " & vbCrLf & "-" & vbCrLf, visti(3)(2))
        Assert.Equal("domanda n. 2", visti(4)(0))
        Assert.Equal(" PUNTI -40     ERRORI N. 3", visti(4)(3))
    End Sub

    <Fact>
    Public Sub HelpShowsTheAnswerAndARightAnswerScoresTwo()
        Dim aiuto As String = Nothing
        Dim n = 0
        Guida(Function(d)
                  If Not EDomanda(d) Then Return ""
                  n += 1
                  If n = 3 Then aiuto = Testo("Label7")
                  If n = 4 Then Throw New Fermo()
                  ' AIUTO makes Label7 show the answer for question 1. The right answer "-" that
                  ' follows is worth 2 points instead of 10.
                  Return {"NO", "AIUTO", "-"}(n - 1)
              End Function)
        Assert.Contains("la risposta giusta è --> -", aiuto)
        Assert.Equal(" PUNTI 2     ERRORI N. 0", Testo("Label6"))
    End Sub

    <Fact>
    Public Sub AnEmptyAnswerAsksTheSameQuestionAgain()
        Dim visti As New List(Of String)
        Guida(Function(d)
                  If Not EDomanda(d) Then Return ""
                  visti.Add(d.Text & Testo("Label6"))
                  If visti.Count = 4 Then Throw New Fermo()
                  ' The empty answer leaves the title and score unchanged. The following "-" moves
                  ' on to domanda n. 2 with 10 points.
                  Return {"NO", "", "-"}(visti.Count - 1)
              End Function)
        Assert.Equal("domanda n. 1 PUNTI 0     ERRORI N. 0", visti(2))
        Assert.Equal("domanda n. 2 PUNTI 10     ERRORI N. 0", visti(3))
    End Sub
End Class
