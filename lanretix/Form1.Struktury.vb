Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Value type, so assigning or storing a Kurs copies it, and changes to a copy leave the
    ''' original untouched.
    ''' </summary>
    Structure Kurs 'publiczna struktura do przechowywania informacjio kursie walut pobranym z NBP
        Dim wt_kurs As Double        'wartość kursu
        Dim wt_kurs_org As Double        'wartość kursu oryginalnego
        Dim wt_kursstr As String     'jak wyżej, tylko jako string ;-)
        Dim wt_waluta As String      'symbol waluty
        Dim wt_waluta_org As String   'symbol waluty oryginalnej
        Dim nrf As String           'numer kursu waluty
        Dim tbl As String           'numer tabeli z NBP
        Dim bank As String          'nazwa banku krajowego
        Dim data As String          'data kursu
        Dim blad As Boolean         'czy wystąpił błąd 
    End Structure

    ''' <summary>
    ''' Also a value type; an unset entry has dt equal to DateTime.MinValue.
    ''' </summary>
    Structure KursOpis 'publiczna struktura do przechowywana kodu kursów walut
        Dim opis As String      'unikalne stringi do opisu kursu
        Dim numer As String     'wartość numeryczna określająca kod danego kursu
        Dim tbl As String       'dopuszczalny nr tabeli (symbol po którym można filtrowac)
        Dim bank As String      'dopuszczalne banki danego kursu
        Dim kurs As String      'symbol kursu którego szukamy
        Dim dt As DateTime      'data do której należy przeliczyć kurs 
    End Structure

#Region "struktura dane Sfery"
    Public Structure faktura
        Dim ngl As String
        ''' <summary>
        ''' These Int16 fields hold at most 32767.
        ''' </summary>
        Dim size As Int16
        Dim sod As Int16
        Dim sdo As Int16
    End Structure
#End Region

#Region "menu_koszty_dodatkowe"
#End Region

End Class
