''' <summary>
''' Global declarations: the program variant, the message box title and device name that
''' FormMain_Load sets from it, the device and measurement record structures, and the last blackbox
''' read by ButtonBBLesen_Click.
''' </summary>
Module Deklarationen
    ''' <summary>
    ''' The program variant: "Caldatia" is NorveVex with the Veldaza device.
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
    ''' One string with its measured values, as the text shown in the grid.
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
    ''' An object record: its own record number and the links to the other objects and its strings.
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
    ''' A string record: its own record number and the links to the previous and next string.
    ''' </summary>
    Structure sMS_Strsatz
        Dim Str_Name As String
        Dim Adr As Short
        Dim Adr_voriger_Str As Short
        Dim Adr_nächster_Str As Short
    End Structure

    ''' <summary>
    ''' One entry of the short-circuit log: voltages in V, current in A.
    ''' </summary>
    Structure DauerKS_Protokoll_Struct
        Dim Spannung_1s_vor_KSM As Short
        Dim Kurzschlussstrom As Short
        Dim Spannung_1s_nach_KSM As Short
        Dim Spannung_2s_nach_KSM As Short
        Dim Spannung_3s_nach_KSM As Short
    End Structure

    ''' <summary>
    ''' The device's blackbox: ten fault counters and the short-circuit log.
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
