''' <summary>
''' Globale Deklarationen: Programmvariante, Titel und Gerätename der Meldungen, die Gerätedaten,
''' die Datensätze der Messdaten und die zuletzt gelesene Blackbox.
''' </summary>
Module Deklarationen
    ''' <summary>
    ''' Programmvariante; "Caldatia" ist NorveVex mit dem Veldaza-Gerät.
    ''' </summary>
    Public Const Versionsname As String = "Caldatia"
    Public MSGBOXTitle As String
    Public Gerätbezeichung As String
    Public Blackbox_Data As Blackbox_Struct

    Structure Gerät_Struct
        Dim verbunden As Boolean
        Dim COM_Anschluss As String
        Dim Gerätetyp As String
        Dim Seriennummer As String
        Dim FW_Version As String
        Dim HW_Version As String
    End Structure

    ''' <summary>
    ''' Ein String mit seinen Messwerten, als Text für die Tabelle.
    ''' </summary>
    Structure sMS_Datensatz
        Dim Objektname As String
        Dim Stringname As String
        Dim DatumUhrzeit As String
        Dim Uoc As String
        Dim Isc As String
        Dim Riso As String
        Dim Uiso As String
        Dim Ue As String
        Dim Rlow As String
        Dim E As String
        Dim T As String
        Dim N As String
        Dim Ib As String
    End Structure

    ''' <summary>
    ''' Objekt-Datensatz im Gerät: eigene Nummer, Verkettung der Objekte und ihrer Strings.
    ''' </summary>
    Structure sMS_Objsatz
        Dim Obj_Name As String
        Dim Adr As Short
        Dim Adr_voriges_Obj As Short
        Dim Adr_nächstes_Obj As Short
        Dim Anzahl_Strings As Short
        Dim Adr_erster_Str As Short
        Dim Adr_letzter_Str As Short
    End Structure

    ''' <summary>
    ''' String-Datensatz im Gerät: eigene Nummer und Verkettung der Strings.
    ''' </summary>
    Structure sMS_Strsatz
        Dim Str_Name As String
        Dim Adr As Short
        Dim Adr_voriger_Str As Short
        Dim Adr_nächster_Str As Short
    End Structure

    ''' <summary>
    ''' Ein Eintrag des Dauerkurzschluss-Protokolls: Spannungen in V, Strom in A.
    ''' </summary>
    Structure DauerKS_Protokoll_Struct
        Dim Spannung_1s_vor_KSM As Short
        Dim Kurzschlussstrom As Short
        Dim Spannung_1s_nach_KSM As Short
        Dim Spannung_2s_nach_KSM As Short
        Dim Spannung_3s_nach_KSM As Short
    End Structure

    ''' <summary>
    ''' Blackbox des Geräts: zehn Fehlerzähler und das Dauerkurzschluss-Protokoll.
    ''' </summary>
    Structure Blackbox_Struct
        Dim Overvoltage As Short
        Dim OverCurrent As Short
        Dim Overheat_Befor_KSM As Short
        Dim Overheat_While_KSM As Short
        Dim _14V_Error_Befor_KSM As Short
        Dim _14V_Error_While_KSM As Short
        Dim Verpolung_1 As Short
        Dim Verpolung_2 As Short
        Dim Verpolung_3 As Short
        Dim Dauerkurzschluss As Short
        Dim DauerKS_Protokoll() As DauerKS_Protokoll_Struct
    End Structure
End Module
