Option Explicit On
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Security.Permissions

Imports System.IO
Imports System.Text.StringBuilder


''' <summary>
''' Web service that writes fixed-width interface files for the warehouse system and reads its
''' confirmation and error files back. Every writer fills a list of field descriptors and hands one
''' record to GeneraArchivo. Every reader takes a bare file name, joins it to the configured folder
''' and slices fields at fixed character offsets.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://microsoft.com/webservices/")> _
Public Class InterfazEasyWMS

#Region "Codigo de Interfaz Web DES"

    ''' <summary>
    ''' Builds a PRO10 product file with one header record and one detail block. Rotation and pallet
    ''' figures come from the caller, and every other field is a constant or left empty. Returns
    ''' whatever GeneraArchivo returns.
    ''' </summary>
    <WebMethod()> _
    Public Function Producto(ByVal _Operation As String, ByVal _ProductCode As String, ByVal _Ean As String, ByVal _IDRotabilidad As String, ByVal _QuantityContype As Integer, ByVal _Tie As Integer, ByVal _High As Integer) As String
        ' Registros is the list of records GeneraArchivo writes, and this method adds exactly one
        ' record to it, so the file holds one header followed by one detail block.
        Dim Registros As New List(Of RegistroEasy_Class)
        ' Variables holds the header fields in the order they are written, and its last entry
        ' carries the detail list instead of a field of its own.
        Dim Variables As New List(Of VariablesEasy_Class)
        ' VarDetail holds the fields of the single detail block, in output order, and is attached
        ' to the carrier entry of Variables once it is complete.
        Dim VarDetail As New List(Of VariablesEasy_Class)
        ' This one helper instance provides the TipoDato format codes, FormateaFechaHora, the
        ' NombreArchivo property and GeneraArchivo. NombreArchivo is set on this same instance
        ' before GeneraArchivo runs.
        Dim EasyWMSClass As New EasyWMS_Class
        ' Every branch of the Select below assigns MaterialABC, so it always holds one letter by
        ' the time it is written.
        Dim MaterialABC As String
        Dim NewProductCode As String

        ' The string is compared against numeric cases, so VB converts it to a number first, and
        ' "1" and "01" both give A. Rotations 1, 2 and 3 map to A, B and C, and any other number
        ' falls back to A.
        Select Case _IDRotabilidad
            ' Any text that converts to a number is accepted, so "2.0" gives B. Text that cannot
            ' convert, such as "X" or an empty string, throws InvalidCastException at this
            ' comparison. Nothing converts to 0 and reaches Case Else, giving A.
            Case 1
                MaterialABC = "A"
            Case 2
                MaterialABC = "B"
            Case 3
                MaterialABC = "C"
            Case Else
                MaterialABC = "A"
        End Select

        ' NEW_PRODUCT_CODE is filled only for operation "M", where it repeats the current code.
        ' For any other operation it stays Nothing.
        If _Operation = "M" Then
            NewProductCode = _ProductCode
        End If

        ' The name is the five-character type prefix followed by whatever FormateaFechaHora
        ' returns for the current time, and no extension is added here. Every writer in this class
        ' builds its name the same way with its own prefix.
        EasyWMSClass.NombreArchivo = "PRO10" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo

        ' The record is created before its fields so that Registros(0) exists for the assignment
        ' at the end of the method.
        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior

        ' Fields are written in the order they are added, and each entry is addressed by its index
        ' right after its Add. Inserting or removing a field means renumbering every index after
        ' it, including the carrier slot that holds the detail block.
        Variables.Add(New VariablesEasy_Class)
        ' The operation goes out in a one-character field, and the same value is repeated as the
        ' second field of the detail block, so both places always agree.
        Variables(0).Nombre = "OPERATION"
        ' _Operation is written as passed. The only value that changes other fields is "M", which
        ' also fills NEW_PRODUCT_CODE.
        Variables(0).Valor = _Operation
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        ' The product code has a 50-character field. The same width is used for PRODUCT_CODE in
        ' every other writer here and in the incoming files the readers slice.
        Variables(1).Nombre = "PRODUCT_CODE"
        Variables(1).Valor = _ProductCode
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "NEW_PRODUCT_CODE"
        ' For operations other than "M" this is Nothing, so the field goes out with no value and
        ' GeneraArchivo decides how it is padded.
        Variables(2).Valor = NewProductCode
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "OWNER_CODE"
        ' The owner code is a fixed constant. Every writer in this class sends the same literal,
        ' in OWNER_CODE or ACCOUNT_CODE, so changing the owner means editing each writer.
        Variables(3).Valor = "LORMETIX"
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "EAN_CODE"
        Variables(4).Valor = _Ean
        Variables(4).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(4).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "PRODUCTTYPE_CODE"
        ' The product type code is a fixed constant. Nothing passed by the caller can change it.
        Variables(5).Valor = "PT"
        Variables(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(5).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "CHANGE_MATERIAL_ABC"
        Variables(6).Valor = "0"
        ' Booleano fields carry "0" or "1" as text and have a width of one. Every Booleano field
        ' this method sends, in the header and in the detail block, is "0".
        Variables(6).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(6).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "MATERIAL_ABC_CODE"
        ' The rotation letter is a single character in a two-character field.
        Variables(7).Valor = MaterialABC
        Variables(7).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(7).Longitud = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "AVG_COST_PACKTYPE"
        ' vbNullString is a null string reference, the same as Nothing, so this field carries no
        ' value. The same holds for every later field set to vbNullString or Nothing in this
        ' class.
        Variables(8).Valor = vbNullString
        Variables(8).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(8).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "DESC_AVG_COST_PACKTYPE"
        Variables(9).Valor = vbNullString
        Variables(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(9).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(10).Nombre = "SUPPLIER_CODE"
        Variables(10).Valor = vbNullString
        Variables(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(10).Longitud = 20

        Variables.Add(New VariablesEasy_Class)
        Variables(11).Nombre = "DATE_CONTROL"
        Variables(11).Valor = "0"
        Variables(11).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(11).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(12).Nombre = "SERIAL_NO_CONTROL"
        Variables(12).Valor = "0"
        Variables(12).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(12).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(13).Nombre = "LOT_CONTROL"
        Variables(13).Valor = "0"
        Variables(13).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(13).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(14).Nombre = "MIXED_LOTS"
        Variables(14).Valor = "0"
        Variables(14).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(14).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(15).Nombre = "CATCH_WEIGHT"
        Variables(15).Valor = "0"
        Variables(15).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(15).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(16).Nombre = "RANDOM_WEIGHT"
        Variables(16).Valor = "0"
        Variables(16).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(16).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(17).Nombre = "MOVEMENT_PACKTYPE"
        Variables(17).Valor = vbNullString
        Variables(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(17).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(18).Nombre = "DESC_MOVEMENT_PACKTYPE"
        Variables(18).Valor = vbNullString
        Variables(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(18).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(19).Nombre = "ORDER_PACKSIZE"
        Variables(19).Valor = vbNullString
        Variables(19).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(19).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(20).Nombre = "DESC_ORDER_PACKSIZE"
        Variables(20).Valor = vbNullString
        Variables(20).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(20).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(21).Nombre = "SHIPPING_PACKTYPE"
        Variables(21).Valor = vbNullString
        Variables(21).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(21).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(22).Nombre = "DESC_SHIPPING_PACKTYPE"
        Variables(22).Valor = vbNullString
        Variables(22).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(22).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(23).Nombre = "PROD_DESC"
        Variables(23).Valor = vbNullString
        Variables(23).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(23).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(24).Nombre = "PROD_ALTDESC"
        Variables(24).Valor = vbNullString
        Variables(24).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(24).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(25).Nombre = "PROD_SHORTDESC"
        Variables(25).Valor = vbNullString
        Variables(25).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(25).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(26).Nombre = "SHELF_LIFE"
        Variables(26).Valor = vbNullString
        ' Decimales-format fields give their total width in Longitud and the number of digits
        ' after the point in Decimales. Only entries of this format set Decimales, and all other
        ' entries leave it at its default.
        Variables(26).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(26).Longitud = 12
        ' SHELF_LIFE and RECEIVE_LIFE use the same 12-wide, 5-decimal shape as most quantity
        ' fields in this class, while the percentage fields further down are 5 wide with 2
        ' decimals.
        Variables(26).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(27).Nombre = "AVG_COST"
        Variables(27).Valor = vbNullString
        Variables(27).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(27).Longitud = 19
        Variables(27).Decimales = 4

        Variables.Add(New VariablesEasy_Class)
        Variables(28).Nombre = "RECEIVE_LIFE"
        Variables(28).Valor = vbNullString
        Variables(28).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(28).Longitud = 12
        Variables(28).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(29).Nombre = "CONTAINER_STACK"
        Variables(29).Valor = vbNullString
        ' Numerico fields give only a width. Like the Decimales fields around it, this one is sent
        ' empty.
        Variables(29).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(29).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(30).Nombre = "PICK_WARN_MESSAGE"
        Variables(30).Valor = vbNullString
        Variables(30).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(30).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(31).Nombre = "VERIFY_METRICS"
        Variables(31).Valor = "0"
        Variables(31).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(31).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(32).Nombre = "UOM_BASE_CODE"
        ' The base unit "UN" and its description "Unidad" are repeated as UOM_CODE and UOM_DESC in
        ' the detail block, so a change to the unit must be made in both places.
        Variables(32).Valor = "UN"
        Variables(32).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(32).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(33).Nombre = "DESC_UOM_BASE_CODE"
        ' The description fills 6 of the 30 characters of its field.
        Variables(33).Valor = "Unidad"
        Variables(33).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(33).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(34).Nombre = "ALLOW_SPLIT"
        Variables(34).Valor = "0"
        Variables(34).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(34).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(35).Nombre = "ALLOW_COMMINGLE"
        Variables(35).Valor = "0"
        Variables(35).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(35).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(36).Nombre = "HAZARD_CODE"
        Variables(36).Valor = vbNullString
        Variables(36).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(36).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(37).Nombre = "OVERCASE_PERCENT"
        Variables(37).Valor = vbNullString
        Variables(37).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(37).Longitud = 5
        Variables(37).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(38).Nombre = "PRODUCT_SUBTYPE_CODE"
        Variables(38).Valor = vbNullString
        Variables(38).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(38).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(39).Nombre = "QUALITY_CONTROL"
        Variables(39).Valor = "0"
        Variables(39).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(39).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(40).Nombre = "CONTAINERTYPE_CODE"
        ' "PALLET" is also sent as the detail block's CONTAINERTYPE_CODE and
        ' DESC_CONTAINERTYPE_CODE, so all three must change together.
        Variables(40).Valor = "PALLET"
        Variables(40).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(40).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(41).Nombre = "PACKAGE"
        Variables(41).Valor = "0"
        Variables(41).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(41).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(42).Nombre = "OUTBOUND_LOGIC"
        Variables(42).Valor = "ID"
        Variables(42).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(42).Longitud = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(43).Nombre = "LOT_FORMULA"
        Variables(43).Valor = vbNullString
        Variables(43).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(43).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(44).Nombre = "CODED"
        Variables(44).Valor = "0"
        ' CODED is declared Numerico with a width of one, not Booleano, although it carries "0"
        ' like the flags around it.
        Variables(44).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(44).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(45).Nombre = "REQ_LOT_REC"
        Variables(45).Valor = "0"
        Variables(45).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(45).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(46).Nombre = "REQ_LOT_EXP"
        Variables(46).Valor = "0"
        Variables(46).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(46).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(47).Nombre = "REQ_MANIPULATION"
        Variables(47).Valor = "0"
        Variables(47).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(47).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(48).Nombre = "MANIPULATION_DESC"
        Variables(48).Valor = vbNullString
        Variables(48).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(48).Longitud = 100

        Variables.Add(New VariablesEasy_Class)
        Variables(49).Nombre = "REC_MORE_PERCENT"
        Variables(49).Valor = vbNullString
        Variables(49).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(49).Longitud = 5
        Variables(49).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(50).Nombre = "UNDER_WEIGHT_PERCENT"
        Variables(50).Valor = vbNullString
        Variables(50).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(50).Longitud = 5
        Variables(50).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(51).Nombre = "OVER_WEIGHT_PERCENT"
        Variables(51).Valor = vbNullString
        Variables(51).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(51).Longitud = 5
        Variables(51).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(52).Nombre = "TEMP_MIN"
        Variables(52).Valor = vbNullString
        Variables(52).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(52).Longitud = 5
        Variables(52).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(53).Nombre = "TEMP_MAX"
        Variables(53).Valor = vbNullString
        Variables(53).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(53).Longitud = 5
        Variables(53).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(54).Nombre = "SUST_MAX_PERCENT"
        Variables(54).Valor = vbNullString
        Variables(54).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(54).Longitud = 5
        Variables(54).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(55).Nombre = "PP_FORMAT"
        Variables(55).Valor = vbNullString
        Variables(55).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(55).Longitud = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(56).Nombre = "NESTED_UOM_CODE"
        Variables(56).Valor = vbNullString
        Variables(56).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(56).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(57).Nombre = "INBOUND_SUBWARE_CODE"
        Variables(57).Valor = vbNullString
        Variables(57).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(57).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(58).Nombre = "MAX_HEIGHT"
        Variables(58).Valor = vbNullString
        Variables(58).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(58).Longitud = 12
        Variables(58).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(59).Nombre = "MIN_HEIGHT"
        Variables(59).Valor = vbNullString
        Variables(59).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(59).Longitud = 12
        Variables(59).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(60).Nombre = "MERGE_DAYS"
        Variables(60).Valor = vbNullString
        Variables(60).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(60).Longitud = 12
        Variables(60).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(61).Nombre = "MAX_STOCK"
        Variables(61).Valor = vbNullString
        Variables(61).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(61).Longitud = 12
        Variables(61).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(62).Nombre = "MIN_STOCK"
        Variables(62).Valor = vbNullString
        Variables(62).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(62).Longitud = 12
        Variables(62).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(63).Nombre = "LOT_CONTROL_NOEXACT"
        Variables(63).Valor = "0"
        Variables(63).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(63).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(64).Nombre = "SUPPLIER_CONTROL"
        Variables(64).Valor = "0"
        Variables(64).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(64).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(65).Nombre = "MAX_PERCENT_IN_AISLE_ZONE"
        Variables(65).Valor = vbNullString
        Variables(65).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(65).Longitud = 8
        Variables(65).Decimales = 2

        Variables.Add(New VariablesEasy_Class)
        Variables(66).Nombre = "DAYS_OF_LIFE_CONTROL"
        Variables(66).Valor = "0"
        Variables(66).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(66).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(67).Nombre = "SIZE_CONTROL"
        Variables(67).Valor = "0"
        Variables(67).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(67).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(68).Nombre = "COLOR_CONTROL"
        Variables(68).Valor = "0"
        Variables(68).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(68).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(69).Nombre = "SOURCE_CONTROL"
        Variables(69).Valor = "0"
        Variables(69).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(69).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(70).Nombre = "DEFAULT_SOURCE"
        Variables(70).Valor = vbNullString
        Variables(70).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(70).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(71).Nombre = "VERSION_CONTROL"
        Variables(71).Valor = "0"
        Variables(71).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(71).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(72).Nombre = "CURRENT_VERSION"
        Variables(72).Valor = vbNullString
        Variables(72).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(72).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(73).Nombre = "PRODUCTION_METHOD_CONTROL"
        Variables(73).Valor = "0"
        Variables(73).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(73).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(74).Nombre = "POST_PRODUCTION_TREAT_CONTROL"
        Variables(74).Valor = "0"
        Variables(74).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(74).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(75).Nombre = "ALLOW_DINAMIC_REPLENISH"
        Variables(75).Valor = "0"
        Variables(75).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(75).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(76).Nombre = "REPLENISH_MODE"
        Variables(76).Valor = "0"
        ' REPLENISH_MODE is a one-digit numeric field with a fixed value of "0".
        Variables(76).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(76).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(77).Nombre = "RECEPTION_STATUS"
        Variables(77).Valor = vbNullString
        Variables(77).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(77).Longitud = 3

        Variables.Add(New VariablesEasy_Class)
        Variables(78).Nombre = "LINE_COUNT"
        ' LINE_COUNT is "1" because exactly one detail block is attached below. Adding a second
        ' block would need this count changed to match.
        Variables(78).Valor = "1"
        Variables(78).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(78).Longitud = 10

        ' This entry has no field of its own. It becomes index 79, the slot that carries the
        ' detail list, so it must stay the last Add after the 79 header fields at indexes 0 to 78.
        Variables.Add(New VariablesEasy_Class)

        '------------------------------------------------------------------------------------------------
        '------------------------------- Detalle de Datos PRO10----------------------------------------------------
        '------------------------------------------------------------------------------------------------
        VarDetail.Add(New VariablesEasy_Class)
        ' Every detail block opens with a one-character "/" marker field.
        VarDetail(0).Nombre = "DETAIL_LINE_START"
        VarDetail(0).Valor = "/"
        VarDetail(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(0).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(1).Nombre = "OPERATION"
        ' The detail operation repeats the header's _Operation, so an "M" call sends "M" in both
        ' places.
        VarDetail(1).Valor = _Operation
        VarDetail(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(1).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(2).Nombre = "UOM_CODE"
        VarDetail(2).Valor = "UN"
        VarDetail(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(2).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(3).Nombre = "UOM_DESC"
        VarDetail(3).Valor = "Unidad"
        VarDetail(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(3).Longitud = 30

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(4).Nombre = "QUANTITY"
        ' QUANTITY is the number of base units in this unit of measure and is fixed at "1",
        ' because the detail's UOM_CODE is the base unit "UN" itself.
        VarDetail(4).Valor = "1"
        VarDetail(4).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(4).Longitud = 12
        VarDetail(4).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(5).Nombre = "PACK_WEIGHT"
        VarDetail(5).Valor = vbNullString
        VarDetail(5).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(5).Longitud = 12
        VarDetail(5).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(6).Nombre = "LENGTH"
        VarDetail(6).Valor = vbNullString
        VarDetail(6).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(6).Longitud = 12
        VarDetail(6).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(7).Nombre = "WIDTH"
        VarDetail(7).Valor = vbNullString
        VarDetail(7).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(7).Longitud = 12
        VarDetail(7).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(8).Nombre = "HEIGHT"
        VarDetail(8).Valor = vbNullString
        VarDetail(8).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(8).Longitud = 12
        VarDetail(8).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(9).Nombre = "PREP_TIME"
        VarDetail(9).Valor = vbNullString
        VarDetail(9).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(9).Longitud = 12
        VarDetail(9).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(10).Nombre = "CONTAINERTYPE_CODE"
        VarDetail(10).Valor = "PALLET"
        VarDetail(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(10).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(11).Nombre = "DESC_CONTAINERTYPE_CODE"
        ' The container type description repeats the code "PALLET" and pads it into a 60-character
        ' field.
        VarDetail(11).Valor = "PALLET"
        VarDetail(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(11).Longitud = 60

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(12).Nombre = "QUANTITY_CONTTYPE"
        ' The pallet quantity goes out as a 12-wide decimal field with 5 decimals, while tie and
        ' high go out as 5-wide whole numbers.
        VarDetail(12).Valor = _QuantityContype.ToString
        VarDetail(12).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(12).Longitud = 12
        VarDetail(12).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(13).Nombre = "TIE"
        ' Integer.ToString writes plain digits with no group separators, so a tie of 12 goes out
        ' as "12" in a five-wide field. The same holds for _High below.
        VarDetail(13).Valor = _Tie.ToString
        VarDetail(13).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(13).Longitud = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(14).Nombre = "HIGH"
        VarDetail(14).Valor = _High.ToString
        VarDetail(14).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(14).Longitud = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(15).Nombre = "PICK_NEG_PERCENT"
        VarDetail(15).Valor = vbNullString
        VarDetail(15).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(15).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(16).Nombre = "PICK_COMP_PERCENT"
        VarDetail(16).Valor = vbNullString
        VarDetail(16).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(16).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(17).Nombre = "COMPLETE_PERCENT"
        VarDetail(17).Valor = vbNullString
        VarDetail(17).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(17).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(18).Nombre = "PREFERABLE"
        VarDetail(18).Valor = "0"
        VarDetail(18).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(18).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(19).Nombre = "REQUIRED"
        VarDetail(19).Valor = "0"
        VarDetail(19).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(19).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(20).Nombre = "LOCK_FROM"
        VarDetail(20).Valor = vbNullString
        ' LOCK_FROM and LOCK_TO use the Fecha format with width 14 and are sent empty.
        VarDetail(20).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(20).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(21).Nombre = "LOCK_TO"
        VarDetail(21).Valor = vbNullString
        VarDetail(21).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(21).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(22).Nombre = "MIN_QUANTITY"
        ' MIN_QUANTITY is fixed at "1", in the same 12-wide, 5-decimal shape as QUANTITY.
        VarDetail(22).Valor = "1"
        VarDetail(22).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(22).Longitud = 12
        VarDetail(22).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(23).Nombre = "CONTAINER_HEIGHT"
        VarDetail(23).Valor = vbNullString
        VarDetail(23).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(23).Longitud = 12
        VarDetail(23).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(24).Nombre = "MIN_QUANTITY_ROUND_PERCENT"
        VarDetail(24).Valor = vbNullString
        VarDetail(24).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(24).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(25).Nombre = "MIN_QUANTITY_MAX_PERCENT"
        ' "100" uses all three digits of the field's width.
        VarDetail(25).Valor = "100"
        VarDetail(25).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(25).Longitud = 3

        'Se agrega la colección de subregistros al registro 
        Variables(79).Detalle = VarDetail

        ' The record is attached only after the detail list is on its carrier, and GeneraArchivo
        ' writes this single record.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset

        ' Nothing here catches exceptions, so a failure inside GeneraArchivo reaches the web
        ' caller as a SOAP fault instead of a result string.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz

    End Function

    ''' <summary>
    ''' Builds a CON05 container receipt for one pallet and product. Quality state "A" is refused
    ''' with a "3" result before any file is written.
    ''' </summary>
    <WebMethod()> _
    Public Function Entradas(ByVal _Pallet As String, ByVal _IDProducto As String, ByVal _cantidad As Double, ByVal _Estado As String) As String
        Dim Registros As New List(Of RegistroEasy_Class)
        Dim Variables As New List(Of VariablesEasy_Class)
        Dim VarDetail As New List(Of VariablesEasy_Class)
        Dim EasyWMSClass As New EasyWMS_Class
        ' Receipts are always sent with operation "A". Unlike Producto, the caller cannot choose
        ' the operation.
        Dim OPERATION As String = "A"
        ' Pallet IDs go out as SSCC, and the readers convert them back with ConvierteSSCCAPallet,
        ' so both conversions must stay paired.
        Dim CONTAINER_NO As String = EasyWMSClass.ConviertePalletASSCC(_Pallet)
        ' The product code and quantity are copied unchanged into the detail block, with no
        ' validation here.
        Dim PRODUCT_CODE As String = _IDProducto
        Dim cantidad As Double = _cantidad
        ' STATUS stays Nothing for any _Estado other than "Q", "A" and "ME", for example "X" or
        ' Nothing. The file is then still written, with an empty STATUS field.
        Dim STATUS As String
        ' "Q" maps to status QTY and "ME" maps to REC.
        Select Case _Estado
            Case "Q"
                STATUS = "QTY"
            Case "A"
                ' The leading "3" matches the failure code used by GeneraTraspaso and
                ' ProcesaDocumento, so callers can test the first character.
                Return "3 : No se puede traspasar pallets con estado de calidad Aprobado"
            Case "ME"
                STATUS = "REC"
        End Select
        ' The file name is set only after the quality check, so a refused call returns before any
        ' helper state is filled or any file is written.
        EasyWMSClass.NombreArchivo = "CON05" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo
        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior
        Variables.Add(New VariablesEasy_Class)
        Variables(0).Nombre = "OPERATION"
        ' OPERATION is the first header field and is always "A" in this method.
        Variables(0).Valor = OPERATION
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(1).Nombre = "CONTAINERTYPE_CODE"
        Variables(1).Valor = "PALLET"
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "CONTAINER_NO"
        ' The converted SSCC, not the caller's pallet ID, is what the warehouse system receives.
        ' The readers turn it back with ConvierteSSCCAPallet.
        Variables(2).Valor = CONTAINER_NO
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "WAREHOUSE_CODE"
        ' "100000" is the warehouse code sent by every writer in this class except Producto, which
        ' has no warehouse field.
        Variables(3).Valor = "100000"
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "WAREHOUSE_CODE"
        Variables(3).Valor = "100000"
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "CONTAINER_PARENT_NO"
        Variables(4).Valor = Nothing
        Variables(4).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(4).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "WEIGHT"
        Variables(5).Valor = Nothing
        Variables(5).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(5).Longitud = 12
        Variables(5).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "CALC_WEIGHT"
        Variables(6).Valor = Nothing
        Variables(6).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(6).Longitud = 12
        Variables(6).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "CUBE"
        Variables(7).Valor = Nothing
        Variables(7).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(7).Longitud = 12
        Variables(7).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "PACK"
        Variables(8).Valor = Nothing
        Variables(8).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(8).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "LINE_COUNT"
        ' LINE_COUNT is "1" because one product detail block is built below.
        Variables(9).Valor = "1"
        Variables(9).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(9).Longitud = 10

        Variables.Add(New VariablesEasy_Class)

        '------------------------------------------------------------------------------------------------
        '------------------------------- Detalle de Datos CON05----------------------------------------------------
        '------------------------------------------------------------------------------------------------
        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(0).Nombre = "DETAIL_LINE_START"
        ' As in Producto, the detail block opens with the one-character "/" marker.
        VarDetail(0).Valor = "/"
        VarDetail(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(0).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(1).Nombre = "PRODUCT_CODE"
        ' The caller's product ID is sent as the 50-character PRODUCT_CODE, with no trimming or
        ' validation here.
        VarDetail(1).Valor = PRODUCT_CODE
        VarDetail(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(1).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(2).Nombre = "UOM_CODE"
        VarDetail(2).Valor = "UN"
        VarDetail(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(2).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(3).Nombre = "QUANTITY"
        ' Double.ToString follows the current culture, so 12.5 becomes "12.5" or "12,5" depending
        ' on the server's settings before GeneraArchivo formats it as a 12-wide, 5-decimal field.
        VarDetail(3).Valor = cantidad.ToString
        VarDetail(3).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(3).Longitud = 12
        VarDetail(3).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(4).Nombre = "OWNER_CODE"
        ' The same fixed owner code as in the other writers, here placed in the detail block
        ' instead of the header.
        VarDetail(4).Valor = "LORMETIX"
        VarDetail(4).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(4).Longitud = 12

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(5).Nombre = "LOT_CODE"
        VarDetail(5).Valor = Nothing
        VarDetail(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(5).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(6).Nombre = "SERIAL_NO"
        VarDetail(6).Valor = Nothing
        VarDetail(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(6).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(7).Nombre = "WEIGHT"
        VarDetail(7).Valor = Nothing
        VarDetail(7).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(7).Longitud = 12
        VarDetail(7).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(8).Nombre = "EXP_DT"
        VarDetail(8).Valor = Nothing
        VarDetail(8).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(8).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(9).Nombre = "SUPPLIER_CODE"
        VarDetail(9).Valor = Nothing
        VarDetail(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(9).Longitud = 20

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(10).Nombre = "STATUS"
        ' The status derived from _Estado goes here. It is three characters wide, which fits both
        ' "QTY" and "REC".
        VarDetail(10).Valor = STATUS
        VarDetail(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(10).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(11).Nombre = "QUALITY"
        VarDetail(11).Valor = Nothing
        VarDetail(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(11).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(12).Nombre = "BEST_BEFORE_DATE"
        VarDetail(12).Valor = Nothing
        VarDetail(12).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(12).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(13).Nombre = "PRODUCTION_DATE"
        VarDetail(13).Valor = Nothing
        VarDetail(13).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(13).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(14).Nombre = "SHELF_LIFE"
        VarDetail(14).Valor = Nothing
        VarDetail(14).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(14).Longitud = 12
        VarDetail(14).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(15).Nombre = "DAYS_OF_LIFE"
        VarDetail(15).Valor = Nothing
        VarDetail(15).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(15).Longitud = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(16).Nombre = "SIZE_CODE"
        VarDetail(16).Valor = Nothing
        VarDetail(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(16).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(17).Nombre = "COLOR_CODE"
        VarDetail(17).Valor = Nothing
        VarDetail(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(17).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(18).Nombre = "SOURCE"
        VarDetail(18).Valor = Nothing
        VarDetail(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(18).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(19).Nombre = "VERSION_CODE"
        VarDetail(19).Valor = Nothing
        VarDetail(19).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(19).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(20).Nombre = "PRODUCTION_METHOD"
        VarDetail(20).Valor = Nothing
        VarDetail(20).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(20).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(21).Nombre = "PRODUCTION_METHOD"
        VarDetail(21).Valor = Nothing
        VarDetail(21).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(21).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(21).Nombre = "POST_PRODUCTION_TREATMENT"
        VarDetail(21).Valor = Nothing
        VarDetail(21).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(21).Longitud = 50

        'Se agrega la colección de subregistros al registro 
        Variables(10).Detalle = VarDetail
        ' The finished descriptor list becomes the single record of the file.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset
        ' The result of GeneraArchivo is returned unchanged, and exceptions from it are not caught
        ' here.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz
    End Function

    ''' <summary>
    ''' Sends several products as the lines of one outbound order. _SalidasPorProducto returns
    ''' Object, which is converted to String implicitly on return, which is why warning BC42016 is
    ''' switched off around that line.
    ''' </summary>
    <WebMethod()> _
    Public Function SalidasPorProducto(ByVal _lista As List(Of SalidasEasy_Class)) As String
#Disable Warning BC42016 ' Conversión de "Objeto" a "String".
        ' The result of GeneraArchivo is passed through unchanged. An empty list throws inside
        ' _SalidasPorProducto, and the exception reaches the caller as a SOAP fault.
        Return _SalidasPorProducto(_lista)
#Enable Warning BC42016 ' Conversión de "Objeto" a "String".
    End Function


    ''' <summary>
    ''' Web entry for an outbound order on a single pallet, built by _Salidas.
    ''' </summary>
    <WebMethod()> _
     Public Function SalidasPorPallet(ByVal _cantidad As Double, ByVal _Descripcion As String, ByVal _Comment As String, ByVal _ProductCode As String, ByVal _IDEstadoCalidad As String, ByVal _pallet As String) As String
#Disable Warning BC42016 ' Conversión de "Objeto" a "String".
        ' _pallet fills the optional last parameter of _Salidas. A Nothing or empty pallet
        ' produces an order that names no container.
        Return _Salidas(_cantidad, _Descripcion, _Comment, _ProductCode, _IDEstadoCalidad, _pallet)
#Enable Warning BC42016 ' Conversión de "Objeto" a "String".
    End Function


    ''' <summary>
    ''' Builds a CST05 quality status change for one container, as a flat record with no detail
    ''' block.
    ''' </summary>
    <WebMethod()> _
    Public Function CambioCalidad(ByVal _ProductCode As String, ByVal _ContainerNo As String, ByVal _IDEstadoCalidad As String, ByVal _operation As String) As String
        ' One record is added, and its fields go straight into Variables with no detail block and
        ' no carrier entry.
        Dim Registros As New List(Of RegistroEasy_Class)
        ' This helper instance names the file, converts the container number and writes the file.
        Dim EasyWMSClass As New EasyWMS_Class
        ' Now is turned into text here using the current culture, so EXPIRATION_DATE receives that
        ' text, not a Date.
        Dim fechaActualParaFormatoTexto As String = Now
        ' STATUS_CODE stays Nothing for any value other than "ME" or "Q", "A" included, and the
        ' file is then written with an empty STATUS_CODE.
        Dim STATUS_CODE As String

        ' "ME" maps to REC and "Q" maps to QTY, the same codes Entradas sends.
        Select Case _IDEstadoCalidad
            Case "ME" : STATUS_CODE = "REC"
            Case "Q" : STATUS_CODE = "QTY"
        End Select

        ' The caller's operation is overwritten, so this file always carries "A" whatever was
        ' passed.
        _operation = "A"
        ' The container number is converted in place, so from here on _ContainerNo holds the SSCC
        ' form, and that is what goes into CONTAINER_NO.
        _ContainerNo = EasyWMSClass.ConviertePalletASSCC(_ContainerNo)

        ' CST05 is the prefix of this file type. It is set before GeneraArchivo runs, as in the
        ' other writers.
        EasyWMSClass.NombreArchivo = "CST05" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo

        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior

        ' Fields 0 to 20 are all header fields. Nothing follows them, because this file type
        ' carries no detail lines.
        Dim Variables As New List(Of VariablesEasy_Class)

        Variables.Add(New VariablesEasy_Class)
        Variables(0).Nombre = "WAREHOUSE_CODE"
        ' The same fixed warehouse code as the other writers, sent here as the first field instead
        ' of after the operation.
        Variables(0).Valor = "100000"
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(1).Nombre = "PRODUCT_CODE"
        Variables(1).Valor = _ProductCode
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "LOT_CODE"
        Variables(2).Valor = Nothing
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "SERIAL_NO"
        Variables(3).Valor = Nothing
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "EXP_DATE"
        ' EXP_DATE is sent empty. The current time goes only into EXPIRATION_DATE below.
        Variables(4).Valor = Nothing
        Variables(4).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(4).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "OWNER_CODE"
        Variables(5).Valor = "LORMETIX"
        Variables(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(5).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "CONTAINER_NO"
        Variables(6).Valor = _ContainerNo
        Variables(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(6).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "STATUS_CODE"
        ' STATUS_CODE is 12 characters wide here, while the receipt file gives its STATUS field
        ' only 3. Both receive the same three-letter codes.
        Variables(7).Valor = STATUS_CODE
        Variables(7).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(7).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "OPERATION"
        ' OPERATION comes ninth in this file type, not first as in the receipt and order files.
        ' Its value is always "A" because of the overwrite above.
        Variables(8).Valor = _operation
        Variables(8).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(8).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "EXPIRATION_DATE"
        ' The text produced from Now is handed to a FechaHora field 14 characters wide, and
        ' GeneraArchivo is left to turn it into that format.
        Variables(9).Valor = fechaActualParaFormatoTexto
        Variables(9).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(9).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(10).Nombre = "QUALITY"
        Variables(10).Valor = Nothing
        Variables(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(10).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(11).Nombre = "BEST_BEFORE_DATE"
        Variables(11).Valor = Nothing
        Variables(11).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(11).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(12).Nombre = "SHELF_LIFE"
        Variables(12).Valor = Nothing
        Variables(12).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(12).Longitud = 12
        Variables(12).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(13).Nombre = "COMMENT"
        Variables(13).Valor = Nothing
        Variables(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(13).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(14).Nombre = "DAYS_OF_LIFE"
        Variables(14).Valor = Nothing
        Variables(14).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(14).Longitud = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(15).Nombre = "SIZE_CODE"
        Variables(15).Valor = Nothing
        Variables(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(15).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(16).Nombre = "COLOR_CODE"
        Variables(16).Valor = Nothing
        Variables(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(16).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(17).Nombre = "SOURCE"
        Variables(17).Valor = Nothing
        Variables(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(17).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(18).Nombre = "VERSION_CODE"
        Variables(18).Valor = Nothing
        Variables(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(18).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(19).Nombre = "PRODUCTION_METHOD"
        Variables(19).Valor = Nothing
        Variables(19).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(19).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(20).Nombre = "POST_PRODUCTION_TREATMENT"
        Variables(20).Valor = Nothing
        Variables(20).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(20).Longitud = 50

        ' The flat list becomes the only record, with no nested detail.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset

        ' The result of GeneraArchivo is returned unchanged, and exceptions are not caught here.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz


    End Function


    ''' <summary>
    ''' Builds a PST04 stock request. It takes no parameters, so every call asks about the product
    ''' code fixed below, with request type "T" and no status filter.
    ''' </summary>
    <WebMethod()> _
   Public Function PeticionContrasteStock() As String
        Dim Registros As New List(Of RegistroEasy_Class)
        Dim Variables As New List(Of VariablesEasy_Class)

        Dim EasyWMSClass As New EasyWMS_Class
        ' The product code is a fixed literal. Asking about another product means editing this
        ' line, because the web method takes no input.
        Dim ProductCode As String = "014-141-701E"
        Dim StatusCode As String = Nothing
        ' The request type is a single fixed character sent in a one-character field.
        Dim RequestType As String = "T"
        ' PST04 is the prefix of this file type, followed by the current timestamp as in the other
        ' writers.
        EasyWMSClass.NombreArchivo = "PST04" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo
        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior
        Variables.Add(New VariablesEasy_Class)
        Variables(0).Nombre = "WAREHOUSE_CODE"
        Variables(0).Valor = "100000"
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(1).Nombre = "PRODUCT_CODE"
        Variables(1).Valor = ProductCode
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "LOT_CODE"
        Variables(2).Valor = Nothing
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "SERIAL_NO"
        Variables(3).Valor = Nothing
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "EXP_DATE"
        Variables(4).Valor = Nothing
        Variables(4).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(4).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "OWNER_CODE"
        Variables(5).Valor = "LORMETIX"
        Variables(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(5).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "STATUS_CODE"
        ' StatusCode is Nothing, so the three-character STATUS_CODE field goes out empty.
        Variables(6).Valor = StatusCode
        Variables(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(6).Longitud = 3

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "QUALITY"
        Variables(7).Valor = Nothing
        Variables(7).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(7).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "BEST_BEFORE_DATE"
        Variables(8).Valor = Nothing
        Variables(8).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(8).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "SHELF_LIFE"
        Variables(9).Valor = Nothing
        Variables(9).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(9).Longitud = 12
        Variables(9).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(10).Nombre = "REQUEST_TYPE"
        ' REQUEST_TYPE is the only field here besides the warehouse, product and owner codes that
        ' carries a value.
        Variables(10).Valor = RequestType
        Variables(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(10).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(11).Nombre = "DAYS_OF_LIFE"
        Variables(11).Valor = Nothing
        Variables(11).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(11).Longitud = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(12).Nombre = "SIZE_CODE"
        Variables(12).Valor = Nothing
        Variables(12).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(12).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(13).Nombre = "COLOR_CODE"
        Variables(13).Valor = Nothing
        Variables(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(13).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(14).Nombre = "SOURCE"
        Variables(14).Valor = Nothing
        Variables(14).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(14).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(15).Nombre = "VERSION_CODE"
        Variables(15).Valor = Nothing
        Variables(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(15).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(16).Nombre = "PRODUCTION_METHOD"
        Variables(16).Valor = Nothing
        Variables(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(16).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(17).Nombre = "POST_PRODUCTION_TREATMENT"
        Variables(17).Valor = Nothing
        Variables(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(17).Longitud = 50

        ' A flat record with 18 fields, from WAREHOUSE_CODE to POST_PRODUCTION_TREATMENT, and no
        ' detail block.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset

        ' The result of GeneraArchivo is returned unchanged.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz

    End Function

    ''' <summary>
    ''' Dispatches an incoming file by its name, where the first three characters pick the handler.
    ''' For example, "SOR09..." goes to _MensajeSOR. _NombreDocumento is filled only for EIM files,
    ''' and the other branches leave it as passed.
    ''' </summary>
    <WebMethod()> _
    Public Function LeeMensaje(ByVal _Mensaje As String, ByRef _NombreDocumento As String) As String  'CONFIRMACION DEL MENSAJEs
        ' Every branch below assigns lstrMsj, so the initial Nothing is never returned.
        Dim lstrMsj As String = Nothing
        ' A Nothing _Mensaje throws NullReferenceException at the length check, before any
        ' dispatch.
        Dim TipoMenaje As String
        ' TipoMensaje's Substring(0, 3) needs at least three characters, and shorter names get the
        ' same answer as an unknown type.
        If _Mensaje.Length > 2 Then
            ' TipoMensaje trims its three characters, so a name starting with "CC " gives "CC" and
            ' falls to Case Else. The match is case-sensitive, so "sor09..." is also rejected.
            TipoMenaje = (TipoMensaje(_Mensaje))

            Select Case TipoMenaje
                Case "CCO"  'confirmacion de contenedor a posiciones
                    ' Each reader opens the named file in the configured folder. A missing file, a
                    ' name that fails NombreArchivoInterfaz or a file shorter than the offsets
                    ' read throws out of this method.
                    lstrMsj = _MensajeCCO(_Mensaje)
                Case "CON"  'confirmacion de contenedor
                    ' CON files are read one character later than CCO and CSO files. The
                    ' difference lives in _MensajeCON, not here.
                    lstrMsj = _MensajeCON(_Mensaje)
                Case "CSO"  'confirmacion de devolcuion de salidas
                    ' The CSO reader returns a sentence that wraps the pallet ID, not the bare ID
                    ' the other readers return.
                    lstrMsj = _MensajeCSO(_Mensaje)
                Case "EIM"   'errores en documentos
                    ' Only this branch hands _NombreDocumento on, and _MensajeEIM overwrites it
                    ' with the start of the file.
                    lstrMsj = _MensajeEIM(_Mensaje, _NombreDocumento)
                Case "SOR"  'confirmacion de Ordenes de salida
                    ' SOR files are read at an offset near 1890 characters, so they must be much
                    ' longer than the other types.
                    lstrMsj = _MensajeSOR(_Mensaje)
                Case Else
                    ' Unknown prefixes get the same text as names that are too short, so callers
                    ' cannot tell the two cases apart.
                    lstrMsj = "Tipo de mensaje no valido"
            End Select
        Else
            ' Names of two characters or fewer never reach TipoMensaje, which would otherwise
            ' throw in Substring.
            lstrMsj = "Tipo de mensaje no valido"
        End If
        ' The result is either the reader's text or the fixed invalid-type message. Exceptions
        ' from the readers are not caught.
        Return lstrMsj
    End Function

    ''' <summary>
    ''' Returns True when the outbound document key exists, which means the key lookup returns at
    ''' least one row.
    ''' </summary>
    <WebMethod()> _
       Public Function ValidaSCode(ByVal _SCode As String) As Boolean
        ' The lookup sets only the document key on a new object, so the result depends only on
        ' _SCode.
        Dim DSValida As DataSet
        Dim obj = New DocumentoSalida_Class
        obj.IDDocumentoSalida = _SCode
        ' Tables(0) is read without a count check, so this method expects SeleccionaLlave to
        ' return at least one table.
        DSValida = obj.SeleccionaLlave

        ' Any number of matching rows counts as existing. Both one row and several rows give True.
        If DSValida.Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads a CSO file, returns its pallet ID and passes the order code back through _Scode.
    ''' </summary>
    <WebMethod()> _
        Public Function RegresaIDConjunoCSO(ByVal _Mensaje As String, ByRef _Scode As String) As String
        ' The helper is used only for the final conversion back to a pallet ID.
        Dim EasyClass As New EasyWMS_Class
        ' The configured folder is joined to the file name with no separator, so the setting must
        ' end with a backslash. Only the first value of the key is used.
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        ' StreamReader(path) decodes the file as UTF-8 unless a byte order mark says otherwise, so
        ' offsets count decoded characters, not bytes.
        Dim objStreamReader As New StreamReader(ruta)
        ' The whole file, line breaks included, becomes one string, which is why the offsets below
        ' can reach past the first line.
        Dim tabla As String = objStreamReader.ReadToEnd
        Dim IDPallet As String

        ' Offsets count from the start of the whole file, line breaks included, because ReadToEnd
        ' returns everything. Characters 10 to 59 hold the order code and 834 to 883 hold the
        ' container. A file shorter than 884 characters makes Substring throw
        ' ArgumentOutOfRangeException.
        _Scode = tabla.Substring(10, 50).Trim
        ' The container is trimmed before conversion here, while _MensajeCCO and _MensajeCON
        ' convert the untrimmed slice and trim afterwards.
        IDPallet = (tabla.Substring(834, 50).Trim)
        objStreamReader.Close()

        ' The converted pallet ID is trimmed again before it is returned, so callers never see
        ' padding from the fixed-width field.
        Return EasyClass.ConvierteSSCCAPallet(IDPallet).Trim
    End Function

    ''' <summary>
    ''' Reads a CCO file and returns the pallet ID taken from 49 characters starting at offset 10.
    ''' </summary>
    <WebMethod()> _
       Public Function RegresaIDConjunoCCO(ByVal _Mensaje As String) As String
        Dim EasyClass As New EasyWMS_Class
        ' The file name passes through NombreArchivoInterfaz first, so a name with any folder part
        ' throws ArgumentException before the folder is joined.
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd

        ' This reads 49 characters from offset 10, one fewer than _MensajeCCO reads from the same
        ' position, so the file must hold at least 59 characters.
        tabla = (tabla.Substring(10, 49).Trim)
        objStreamReader.Close()

        ' The trimmed slice is converted back from SSCC form, and the result is trimmed once more.
        Return EasyClass.ConvierteSSCCAPallet(tabla).Trim
    End Function

    ''' <summary>
    ''' Moves a container to a location and returns "1" on success or "3" on failure. A failure is
    ''' logged with the container, the location and the error text. The location must be numeric
    ''' text, because CLng throws otherwise.
    ''' </summary>
    <WebMethod()> _
      Public Function GeneraTraspaso(ByVal sIDConjunto As String, ByVal sIDBodega As Integer, ByVal sIDUbicacion As String) As String
        ' A new transfer object is created for each call, so its Err and ErrorStr reflect only
        ' this transfer.
        Dim traspMov As New Traspaso_Class
        Dim sResultado As String

        ' CLng converts the location text, so "100002" gives 100002 and "12.6" rounds to 13. Text
        ' that is not numeric throws InvalidCastException here, before any transfer runs. The
        ' other arguments are fixed values.
        traspMov.TraspasoInterno(sIDConjunto, "LORSANIX", 1, CLng(sIDUbicacion), -1)
        ' Only failures that TraspasoInterno reports through Err are turned into "3". An exception
        ' it throws is not caught and reaches the caller.
        If traspMov.Err Then
            ' ErrorStr is joined directly after the location number with no separator, so the
            ' logged text runs the two together.
            AgregaErrorBitacora("El conjunto " & sIDConjunto & " No ha podido ser traspasado a la ubicacion " & sIDUbicacion & traspMov.ErrorStr)
            ' "3" is the failure code shared with Entradas and ProcesaDocumento.
            sResultado = "3"
        Else
            ' "1" is the only success value. ActualizaDetalleSalida compares against it before
            ' archiving the file.
            sResultado = "1"
        End If

        ' The result is always "1" or "3" when TraspasoInterno returns normally.
        Return sResultado
    End Function

    ''' <summary>
    ''' Archives a processed file by copying EIM files into ConError and all others into Procesados,
    ''' then deleting the original. Returns "1", or "3" on any exception.
    ''' </summary>
    <WebMethod()> _
    Public Function ProcesaDocumento(ByRef _file As String) As String
        ' The folder setting is read before the Try, so a missing key throws out of the method
        ' instead of returning "3".
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0)
        Try
            ' _file is ByRef and receives the checked name, which is the same text as passed. An
            ' invalid name throws ArgumentException inside the Try, and the method returns "3".
            _file = NombreArchivoInterfaz(_file)
            ' If Procesados already holds this name, no copy is made and the original is simply
            ' deleted. Only Procesados is checked here, even for EIM files.
            If Not File.Exists(ruta & "Procesados\" & _file) Then
                ' A name shorter than three characters cannot reach this check, because
                ' TipoMensaje's Substring would throw and the method would return "3".
                If TipoMensaje(_file) = "EIM" Then
                    ' ConError is created when missing, but Procesados must already exist or its
                    ' copy throws.
                    If (Directory.Exists(ruta & "ConError\")) Then
                        ' File.Copy does not overwrite, so a name already present in ConError
                        ' throws and the call ends with "3".
                        File.Copy(ruta & _file, ruta & "ConError\" & _file)
                    Else
                        ' CreateDirectory builds the folder path under the configured folder. The
                        ' copy that follows is the same as in the branch above.
                        Directory.CreateDirectory(ruta & "ConError\")
                        File.Copy(ruta & _file, ruta & "ConError\" & _file)
                    End If
                Else
                    ' Non-EIM files go to Procesados, which this method does not create.
                    File.Copy(ruta & _file, ruta & "Procesados\" & _file)
                End If
            End If
            ' The delete runs only after a copy succeeded or a copy was already there. Any
            ' exception before this line leaves the original in place.
            File.Delete(ruta & _file)
            ' "1" means the original was removed from the input folder, whether or not a copy was
            ' made in this call.
            Return "1"
        Catch ex As Exception
            ' The exception is discarded and nothing is logged here, so callers see only "3".
            Return "3"
        End Try
    End Function

    ''' <summary>
    ''' Writes a log entry tagged with interface type 4. It is exposed as a web method and also
    ''' called from GeneraTraspaso.
    ''' </summary>
    <WebMethod()> _
        Public Sub AgregaErrorBitacora(ByVal _mensaje As String)
        ' A new log object is used for each entry, so entries do not share state.
        Dim _bitWeb As New BitacoraWebService_Class
        _bitWeb.IDTipoInterfaz = 4
        _bitWeb.Mensaje = _mensaje
        ' Agrega stores the entry. This method does not catch its exceptions, so a logging failure
        ' inside GeneraTraspaso propagates out of that method too.
        _bitWeb.Agrega()
    End Sub

    ''' <summary>
    ''' Applies a confirmation file line by line. For each detail it updates the delivered quantity,
    ''' reloads the container, sets its location and transfers it. Returns "1" or the detail error
    ''' text.
    ''' </summary>
    <WebMethod()> _
      Public Function ActualizaDetalleSalida(ByVal _mensaje As String) As String
        ' The helper only converts container numbers from SSCC form back to pallet IDs.
        Dim EasyClass As New EasyWMS_Class
        ' DetSal is shared by all lines of the file. The document ID set from the header stays on
        ' it, and the detail keys are reset on each detail line.
        Dim DetSal As New DetalleSalida_Class
        ' ConSal is also shared across lines and is reloaded by key for each container.
        Dim ConSal As New Conjunto_Class
        ' ruta is kept so the loop can later check whether the file is still in the folder before
        ' archiving it.
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_mensaje)
        ' Encoding.Default is used with byte order mark detection, so a file with a BOM is read in
        ' that encoding and any other file in the system ANSI code page.
        Dim objStreamReader As New StreamReader(ruta, System.Text.Encoding.Default, True)
        ' contador counts non-empty lines from 1, so 1 is the header, 2 is the skipped line and 3
        ' is the first detail.
        Dim contador As Integer = 1
        ' indextransaction numbers the detail lines from 1 and becomes IDDetalleSalida for each.
        Dim indextransaction As Integer = 1

        ' Blank lines are skipped and do not advance contador, so header and detail positions
        ' count only non-empty lines.
        Do While objStreamReader.Peek() <> -1
            ' ReadLine strips the line terminator, so offsets here are counted within each line,
            ' unlike the readers that use ReadToEnd and count across the whole file.
            Dim tabla As String = objStreamReader.ReadLine
            If Not String.IsNullOrEmpty(tabla) Then
                Dim CantidadSurtida As String
                Dim Decimales As String

                ' The first non-empty line is the header, and characters 10 to 59 hold the
                ' outbound document ID. That ID stays on DetSal for every later line, while the
                ' other keys are reset on each detail line.
                If contador = 1 Then
                    ' A header line shorter than 60 characters throws ArgumentOutOfRangeException
                    ' here, and no detail is updated.
                    DetSal.IDDocumentoSalida = tabla.Substring(10, 50).Trim
                End If

                ' The second non-empty line is skipped, and from the third on each line is one
                ' detail. Details are numbered 1, 2, 3 in file order, so the file must list them
                ' in the same order as the stored detail numbers.
                If contador > 2 Then
                    ' Company 1 and sub-detail 1 are fixed keys, so only sub-detail 1 of each
                    ' detail is ever updated.
                    DetSal.IDCompania = 1
                    DetSal.IDDetalleSalida = indextransaction
                    DetSal.IDSubDetalleSalida = 1
                    ' The quality state sent with each update is the fixed value "A", whatever the
                    ' file says.
                    DetSal.IDEstadoCalidad = "A"
                    ' Each detail line holds the product code at characters 100 to 149 and the
                    ' container at 0 to 49.
                    DetSal.IDProducto = tabla.Substring(100, 50).Trim
                    ' This looks up the stored required quantity for this detail, sub-detail 1,
                    ' and gives 0 when no row exists.
                    DetSal.CantidadRequerida = _regresaCantidadRequeridaDS(DetSal.IDDocumentoSalida, DetSal.IDDetalleSalida)
                    ' The delivered quantity is 7 integer digits at offset 160 and 5 decimal
                    ' digits at offset 167, joined with a dot. For example, "0000012" and "50000"
                    ' give "0000012.50000", which is 12.5.
                    CantidadSurtida = (tabla.Substring(160, 7))
                    ' Only the decimal part is trimmed. A detail line shorter than 172 characters
                    ' throws here, after the earlier lines were already saved.
                    Decimales = (tabla.Substring(167, 5).Trim)
                    ' The integer part is not trimmed, so any spaces in its seven characters stay
                    ' in the joined text.
                    DetSal.CantidadSurtida = CantidadSurtida & "." & Decimales
                    ' Modifica writes the detail with the keys set above. Its failure is only
                    ' recorded in DetSal.Err, which is checked after the container and transfer
                    ' steps below, so those steps still run for a failed line.
                    DetSal.Modifica()

                    'CONJUNTO
                    ConSal.IDConjunto = (EasyClass.ConvierteSSCCAPallet(tabla.Substring(0, 50).Trim))
                    ' ConSal is reused across lines. Loading by key each time replaces the
                    ' previous container's data before the location is changed.
                    ConSal.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    ' The container record is given location 100003 and saved, and the transfer
                    ' call below then asks to move it to 100002.
                    ConSal.IDUbicacion = 100003
                    ' The location change is saved before the transfer. If the transfer fails, the
                    ' container keeps this location.
                    ConSal.Modifica()

                    ' GeneraTraspaso returns text. Comparing it with 1 converts the text to a
                    ' number, so only the "1" success code passes. The archive step runs inside
                    ' the loop after each successful transfer, and File.Exists skips it once the
                    ' file is no longer in the folder.
                    If ((GeneraTraspaso(ConSal.IDConjunto, 10, 100002)) = 1) Then
                        ' The check uses the full path built at the start, so after the first
                        ' successful archive later lines find no file and skip this step.
                        If File.Exists(ruta) Then
                            ' ProcesaDocumento receives _mensaje ByRef, and its "1" or "3" result
                            ' is not checked here.
                            ProcesaDocumento(_mensaje)
                        End If

                    End If

                    ' Processing stops at the first failed detail update, and lines already
                    ' handled keep their updates.
                    If DetSal.Err Then
                        ' Exiting here skips the counter updates, so the loop ends on the failed
                        ' line.
                        Exit Do
                    End If

                    ' This counter advances only on detail lines, which keeps IDDetalleSalida in
                    ' step with the file's detail order.
                    indextransaction = indextransaction + 1
                End If
                ' Every non-empty line advances contador, header and second line included.
                contador = contador + 1
            End If
        Loop
        ' The reader is closed only when the loop ends normally. An exception from a Substring
        ' above leaves this line unreached.
        objStreamReader.Close()
        ' The result depends on the last Modifica. With fewer than three non-empty lines no
        ' Modifica runs, and the result depends only on DetSal's initial Err.
        If Not DetSal.Err Then
            Return "1"
        Else
            ' The error text comes from the detail update, not from the container or transfer
            ' steps.
            Return DetSal.ErrorStr
        End If
    End Function

    ''' <summary>
    ''' Returns True only when characters 60 to 89 of the CCO file, trimmed, equal "IN_WAREHOUSE".
    ''' The comparison is case-sensitive.
    ''' </summary>
    <WebMethod()> _
 Public Function ValidaStatusCCO(ByRef _NombreDocumento As String) As Boolean
        Dim status As String = Nothing
        Dim tabla As String = Nothing
        ' _NombreDocumento is checked by NombreArchivoInterfaz and left unchanged, although it is
        ' passed ByRef.
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_NombreDocumento)
        Dim objStreamReader As New StreamReader(ruta)
        tabla = objStreamReader.ReadToEnd
        ' The file must hold at least 90 characters, or Substring throws
        ' ArgumentOutOfRangeException.
        status = (tabla.Substring(60, 30))
        objStreamReader.Close()
        ' Surrounding spaces are ignored, but any other difference, such as lower case, gives
        ' False.
        If status.Trim = "IN_WAREHOUSE" Then
            Return True
        Else
            Return False
        End If
    End Function

#Enable Warning BC42016 ' Conversión de "Objeto" a "String".
#End Region

#Region "Codigo de Interfaz Web PRO"

#Disable Warning BC42016 ' Conversión de "Objeto" a "String".
    ''' <summary>
    ''' Builds a SOR09 outbound order with a single detail line, optionally tied to one pallet, and
    ''' returns GeneraArchivo's result as Object.
    ''' </summary>
    Private Function _Salidas(
        ByVal _cantidad As Double,
        ByVal _Descripcion As String,
        ByVal _Comment As String,
        ByVal _ProductCode As String,
        ByVal _IDEstadoCalidad As String,
        Optional ByVal _pallet As String = Nothing) As Object
        ' As in the other writers, one record holds the header fields, and its last entry carries
        ' the single detail block.
        Dim Registros As New List(Of RegistroEasy_Class)
        Dim Variables As New List(Of VariablesEasy_Class)
        Dim VarDetail As New List(Of VariablesEasy_Class)

        Dim EasyWMSClass As New EasyWMS_Class
        ' Orders are always sent with operation "A".
        Dim OPERATION As String = "A"
        ' Every call gets a new order code made of "SCode" and the current timestamp.
        Dim DOCUMENT As String = "SCode" & EasyWMSClass.FormateaFechaHora(Now)
        ' The quantity is kept as a Double and handed to the detail field without turning it into
        ' text first.
        Dim QUANTITY As Double = _cantidad
        ' STOP_NUMBER is never assigned, so it is 0 and goes out as "0".
        Dim STOP_NUMBER As Integer
        Dim VERIFY_STOCK As Integer = 0
        Dim FOLLOW_SEQUENCE As Integer = 0
        ' Every branch of the Select below assigns REQUIRE_STATUS_CODE, either a code or Nothing.
        Dim REQUIRE_STATUS_CODE As String
        ' CONTAINER_NO starts as the caller's pallet and is replaced by its SSCC form only when
        ' the pallet is not empty.
        Dim CONTAINER_NO As String = _pallet
        ' Assigning Nothing to a Double gives 0, so SUSTITUTE_QTTY carries 0, not an empty value.
        Dim SUSTITUTE_QTTY As Double = Nothing

        ' In VB string comparison Nothing and "" are equal, so an empty pallet skips the
        ' conversion and CONTAINER_NO stays as passed.
        If _pallet <> Nothing Then
            CONTAINER_NO = EasyWMSClass.ConviertePalletASSCC(_pallet)
        End If

        ' "Q" asks for stock in status BRK, "A" leaves the status empty, and anything else, "ME"
        ' included, asks for REC. These codes differ from the ones Entradas and CambioCalidad send
        ' for the same states.
        Select Case _IDEstadoCalidad
            Case "Q" : REQUIRE_STATUS_CODE = "BRK"
            Case "A" : REQUIRE_STATUS_CODE = Nothing
            Case Else : REQUIRE_STATUS_CODE = "REC"
        End Select


        ' The order code above and this file name each read the clock separately, so their
        ' timestamps can differ if the clock moves between the two calls.
        EasyWMSClass.NombreArchivo = "SOR09" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo

        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior

        Variables.Add(New VariablesEasy_Class)
        Variables(0).Nombre = "OPERATION"
        Variables(0).Valor = OPERATION
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(1).Nombre = "SORDER_CODE"
        ' SORDER_CODE is the generated "SCode" value, so each call creates a new order and never
        ' updates an old one.
        Variables(1).Valor = DOCUMENT
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "WAREHOUSE_CODE"
        Variables(2).Valor = "100000"
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "DESCRIPTION"
        ' The caller's description and comment go out in fields 100 and 255 characters wide.
        Variables(3).Valor = _Descripcion
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 100

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "COMMENT"
        Variables(4).Valor = _Comment
        Variables(4).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(4).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "TYPE_CODE"
        ' TYPE_CODE and TYPE_DESCRIPTION are fixed constants, the same in both order writers.
        Variables(5).Valor = "LOG"
        Variables(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(5).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "TYPE_DESCRIPTION"
        Variables(6).Valor = "TALLARIX"
        Variables(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(6).Longitud = 100

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "PRIORITY"
        ' Priority is a fixed "5" in a 10-wide numeric field.
        Variables(7).Valor = "5"
        Variables(7).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(7).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "ACCOUNT_CODE"
        Variables(8).Valor = "LORMETIX"
        Variables(8).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(8).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "STAGING_LOC_CODE"
        Variables(9).Valor = Nothing
        Variables(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(9).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(10).Nombre = "DOOR_CODE"
        Variables(10).Valor = Nothing
        Variables(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(10).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(11).Nombre = "ROUTE_CODE"
        Variables(11).Valor = Nothing
        Variables(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(11).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(12).Nombre = "STOP_NUMBER"
        ' This sends "0", because STOP_NUMBER was never set.
        Variables(12).Valor = STOP_NUMBER.ToString
        Variables(12).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(12).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(13).Nombre = "CARRIER_CODE"
        Variables(13).Valor = Nothing
        Variables(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(13).Longitud = 20

        Variables.Add(New VariablesEasy_Class)
        Variables(14).Nombre = "CONTAINERTYPE_CODE"
        Variables(14).Valor = Nothing
        Variables(14).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(14).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(15).Nombre = "DOCUMENT"
        Variables(15).Valor = Nothing
        Variables(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(15).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(16).Nombre = "TRANSPORT_TYPE"
        Variables(16).Valor = Nothing
        Variables(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(16).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(17).Nombre = "SOURCE"
        Variables(17).Valor = Nothing
        Variables(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(17).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(18).Nombre = "DELIVERY_INST"
        Variables(18).Valor = Nothing
        Variables(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(18).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(19).Nombre = "ALLOCATE_DATE"
        ' Now is given to Valor directly here, while CambioCalidad turns it into text first. The
        ' four planning dates and RELEASE_DATE each read the clock separately.
        Variables(19).Valor = Now
        Variables(19).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(19).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(20).Nombre = "PROCESS_DATE"
        Variables(20).Valor = Now
        Variables(20).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(20).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(21).Nombre = "SHIPPING_DATE"
        Variables(21).Valor = Now
        Variables(21).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(21).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(22).Nombre = "PLANNED_LOAD_DATE"
        Variables(22).Valor = Now
        Variables(22).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(22).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(23).Nombre = "CONTAINERS"
        Variables(23).Valor = Nothing
        Variables(23).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(23).Longitud = 12
        Variables(23).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(24).Nombre = "VERIFY_STOCK"
        ' VERIFY_STOCK and FOLLOW_SEQUENCE are Integer 0, and ToString turns them into the text
        ' "0" used by the Booleano fields.
        Variables(24).Valor = VERIFY_STOCK.ToString
        Variables(24).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(24).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(25).Nombre = "FOLLOW_SEQUENCE"
        Variables(25).Valor = FOLLOW_SEQUENCE.ToString
        Variables(25).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(25).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(26).Nombre = "RELEASE_DATE"
        Variables(26).Valor = Now
        Variables(26).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(26).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(27).Nombre = "SUPPLIER_CODE"
        Variables(27).Valor = Nothing
        Variables(27).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(27).Longitud = 20

        Variables.Add(New VariablesEasy_Class)
        Variables(28).Nombre = "AUTO_RESERVE_DATE"
        Variables(28).Valor = Nothing
        Variables(28).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(28).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(29).Nombre = "VALID_DATE"
        Variables(29).Valor = Nothing
        Variables(29).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(29).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(30).Nombre = "WAREHOUSE_CODE_DEST"
        Variables(30).Valor = Nothing
        Variables(30).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(30).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(31).Nombre = "NUM_LINES"
        ' NUM_LINES is "1", matching the single detail block built below.
        Variables(31).Valor = "1"
        Variables(31).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(31).Longitud = 10

        ' This carrier entry becomes index 32 and holds the detail list, so it must stay the last
        ' Add after the 32 header fields.
        Variables.Add(New VariablesEasy_Class)


        '------------------------------------------------------------------------------------------------
        '------------------------------- Detalle de Datos SOR09----------------------------------------------------
        '------------------------------------------------------------------------------------------------
        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(0).Nombre = "DETAIL_LINE_START"
        VarDetail(0).Valor = "/"
        VarDetail(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(0).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(1).Nombre = "LINE_NUMBER"
        ' This order always has one line, numbered "1".
        VarDetail(1).Valor = "1"
        VarDetail(1).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(1).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(2).Nombre = "PRODUCT_CODE"
        VarDetail(2).Valor = _ProductCode
        VarDetail(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(2).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(3).Nombre = "LOT_CODE"
        VarDetail(3).Valor = Nothing
        VarDetail(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(3).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(4).Nombre = "QUANTITY"
        ' The Double is handed over as it is. Whatever turns it into text inside GeneraArchivo
        ' decides the decimal separator.
        VarDetail(4).Valor = QUANTITY
        VarDetail(4).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(4).Longitud = 12
        VarDetail(4).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(5).Nombre = "EAN_CODE"
        VarDetail(5).Valor = Nothing
        VarDetail(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(5).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(6).Nombre = "SERIAL_NO"
        VarDetail(6).Valor = Nothing
        VarDetail(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(6).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(7).Nombre = "EXPIRATION_DATE"
        VarDetail(7).Valor = Nothing
        VarDetail(7).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(7).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(8).Nombre = "SHELF_DAYS"
        VarDetail(8).Valor = Nothing
        VarDetail(8).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(8).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(9).Nombre = "UOM_CODE"
        VarDetail(9).Valor = "UN"
        VarDetail(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(9).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(10).Nombre = "REQUIRED_TO_SHIP"
        VarDetail(10).Valor = "0"
        VarDetail(10).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(10).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(11).Nombre = "COMMENT"
        VarDetail(11).Valor = Nothing
        VarDetail(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(11).Longitud = 255

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(12).Nombre = "IS_CRITICAL"
        VarDetail(12).Valor = "0"
        VarDetail(12).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(12).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(13).Nombre = "CUSTSP_LINE_NO"
        VarDetail(13).Valor = Nothing
        VarDetail(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(13).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(14).Nombre = "EXPECTED_DATE"
        VarDetail(14).Valor = Nothing
        VarDetail(14).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(14).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(15).Nombre = "CUSTOMER_CODE"
        VarDetail(15).Valor = Nothing
        VarDetail(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(15).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(16).Nombre = "REQUIRE_STATUS_CODE"
        ' This is the status derived from _IDEstadoCalidad. For "A" it is Nothing, so the field
        ' goes out empty.
        VarDetail(16).Valor = REQUIRE_STATUS_CODE
        VarDetail(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(16).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(17).Nombre = "REJECT_STATUS_CODE"
        VarDetail(17).Valor = Nothing
        VarDetail(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(17).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(18).Nombre = "OWNER_CODE"
        VarDetail(18).Valor = "LORMETIX"
        VarDetail(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(18).Longitud = 12

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(19).Nombre = "PREF_REQ_STATUS_CODE"
        VarDetail(19).Valor = Nothing
        VarDetail(19).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(19).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(20).Nombre = "CONTAINER_NO"
        ' When a pallet was given, this is its SSCC form. Otherwise it is whatever was passed,
        ' Nothing or empty.
        VarDetail(20).Valor = CONTAINER_NO
        VarDetail(20).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(20).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(21).Nombre = "QUANTITY_TO_RESERVE"
        VarDetail(21).Valor = Nothing
        VarDetail(21).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(21).Longitud = 12
        VarDetail(21).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(22).Nombre = "SERIE_CONTROL"
        VarDetail(22).Valor = "0"
        VarDetail(22).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(22).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(23).Nombre = "SALE_PRICE"
        VarDetail(23).Valor = Nothing
        VarDetail(23).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(23).Longitud = 12
        VarDetail(23).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(24).Nombre = "LABELS_NO"
        VarDetail(24).Valor = Nothing
        VarDetail(24).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(24).Longitud = 3

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(25).Nombre = "CONTAINERTYPE_CODE"
        VarDetail(25).Valor = Nothing
        VarDetail(25).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(25).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(26).Nombre = "SUBSTITUTE_PROD_CODE"
        VarDetail(26).Valor = Nothing
        VarDetail(26).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(26).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(27).Nombre = "PREFERABLE_UOM_CODE"
        VarDetail(27).Valor = Nothing
        VarDetail(27).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(27).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(28).Nombre = "MIN_SHELF_LIFE"
        VarDetail(28).Valor = Nothing
        VarDetail(28).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(28).Longitud = 12
        VarDetail(28).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(29).Nombre = "ROUND_CONTROL"
        ' ROUND_CONTROL, MIXED_LOGISTIC and DISABLE_ALT_PRODUCT are the only detail flags sent as
        ' "1". Every other Booleano detail field here is "0".
        VarDetail(29).Valor = "1"
        VarDetail(29).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(29).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(30).Nombre = "MIXED_LOGISTIC"
        VarDetail(30).Valor = "1"
        VarDetail(30).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(30).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(31).Nombre = "QUALITY"
        VarDetail(31).Valor = Nothing
        VarDetail(31).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(31).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(32).Nombre = "BEST_BEFORE_DATE"
        VarDetail(32).Valor = Nothing
        VarDetail(32).Formato = EasyWMSClass.TipoDato.Fecha
        VarDetail(32).Longitud = 14

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(33).Nombre = "LOCATION_LABEL"
        VarDetail(33).Valor = Nothing
        VarDetail(33).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(33).Longitud = 20

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(34).Nombre = "CATCH_WEIGHT"
        VarDetail(34).Valor = "0"
        VarDetail(34).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(34).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(35).Nombre = "SUSTITUTE_QTTY"
        ' SUSTITUTE_QTTY is 0, so this Decimales field carries a zero value, not an empty one.
        VarDetail(35).Valor = SUSTITUTE_QTTY
        VarDetail(35).Formato = EasyWMSClass.TipoDato.Decimales
        VarDetail(35).Longitud = 12
        VarDetail(35).Decimales = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(36).Nombre = "DISABLE_ALT_PRODUCT"
        ' Like ROUND_CONTROL and MIXED_LOGISTIC, this flag is fixed at "1".
        VarDetail(36).Valor = "1"
        VarDetail(36).Formato = EasyWMSClass.TipoDato.Booleano
        VarDetail(36).Longitud = 1

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(37).Nombre = "ALT_UOM_CODE"
        VarDetail(37).Valor = Nothing
        VarDetail(37).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(37).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(38).Nombre = "FROM_FACTOR"
        VarDetail(38).Valor = Nothing
        VarDetail(38).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(38).Longitud = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(39).Nombre = "TO_FACTOR"
        VarDetail(39).Valor = Nothing
        VarDetail(39).Formato = EasyWMSClass.TipoDato.Numerico
        VarDetail(39).Longitud = 5

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(40).Nombre = "SIZE_CODE"
        VarDetail(40).Valor = Nothing
        VarDetail(40).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(40).Longitud = 10

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(41).Nombre = "COLOR_CODE"
        VarDetail(41).Valor = Nothing
        VarDetail(41).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(41).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(42).Nombre = "SOURCE"
        VarDetail(42).Valor = Nothing
        VarDetail(42).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(42).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(43).Nombre = "VERSION_CODE"
        VarDetail(43).Valor = Nothing
        VarDetail(43).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(43).Longitud = 50

        VarDetail.Add(New VariablesEasy_Class)
        VarDetail(44).Nombre = "RESERVE_MARK"
        VarDetail(44).Valor = Nothing
        VarDetail(44).Formato = EasyWMSClass.TipoDato.Alfanumerico
        VarDetail(44).Longitud = 1

        'Se agrega la colección de subregistros al registro 
        Variables(32).Detalle = VarDetail

        ' The finished header list, with its carrier at index 32, becomes the single record.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset

        ' The result of GeneraArchivo is returned as Object. SalidasPorPallet converts it to
        ' String.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz
    End Function

    ''' <summary>
    ''' Builds one SOR09 order from a list of items, with one detail line per item. The first item
    ''' supplies the document code, status, description and comment for the whole order. An empty
    ''' list makes _listaDatos(0) throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Function _SalidasPorProducto(ByVal _listaDatos As List(Of SalidasEasy_Class)) As Object
        ' One record holds the header fields followed by one carrier entry per item, each with its
        ' own detail list.
        Dim Registros As New List(Of RegistroEasy_Class)
        Dim Variables As New List(Of VariablesEasy_Class)
        Dim VarDetail As New List(Of VariablesEasy_Class)

        Dim EasyWMSClass As New EasyWMS_Class
        Dim i As Integer
        Dim index As Integer = 0

        Dim OPERATION As String = "A"
        ' Unlike _Salidas, the order code is not generated here. It comes from the first item, so
        ' the caller decides which outbound document the file belongs to.
        Dim NVchDOCUMENT As String = _listaDatos(0).IDDocumentoSalida

        Dim STOP_NUMBER As Integer
        Dim intVERIFY_STOCK As Integer = 0
        Dim intFOLLOW_SEQUENCE As Integer = 0
        Dim REQUIRE_STATUS_CODE As String
        ' CONTAINER_NO is never assigned, so no line of this order names a container.
        Dim CONTAINER_NO As String = Nothing
        Dim SUSTITUTE_QTTY As Double = Nothing

        ' The status comes only from the first item, and the same REQUIRE_STATUS_CODE is written
        ' on every line.
        Select Case _listaDatos(0).idEstadoCalidad
            Case "Q" : REQUIRE_STATUS_CODE = "BRK"
            Case "A" : REQUIRE_STATUS_CODE = Nothing
            Case Else : REQUIRE_STATUS_CODE = "REC"
        End Select


        EasyWMSClass.NombreArchivo = "SOR09" & EasyWMSClass.FormateaFechaHora(Now) 'Fija el nombre del archivo

        Registros.Add(New RegistroEasy_Class) 'El universo de datos enviado se parametriza en el modulo posterior

        Variables.Add(New VariablesEasy_Class)
        Variables(0).Nombre = "OPERATION"
        Variables(0).Valor = OPERATION
        Variables(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(0).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(1).Nombre = "SORDER_CODE"
        ' The caller's document code is written into a 50-character field.
        Variables(1).Valor = NVchDOCUMENT
        Variables(1).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(1).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(2).Nombre = "WAREHOUSE_CODE"
        Variables(2).Valor = "100000"
        Variables(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(2).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(3).Nombre = "DESCRIPTION"
        ' Description and comment are also taken from the first item. Those of later items are
        ' ignored.
        Variables(3).Valor = _listaDatos(0).descripcion
        Variables(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(3).Longitud = 100

        Variables.Add(New VariablesEasy_Class)
        Variables(4).Nombre = "COMMENT"
        Variables(4).Valor = _listaDatos(0).comment
        Variables(4).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(4).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(5).Nombre = "TYPE_CODE"
        Variables(5).Valor = "LOG"
        Variables(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(5).Longitud = 30

        Variables.Add(New VariablesEasy_Class)
        Variables(6).Nombre = "TYPE_DESCRIPTION"
        Variables(6).Valor = "TALLARIX"
        Variables(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(6).Longitud = 100

        Variables.Add(New VariablesEasy_Class)
        Variables(7).Nombre = "PRIORITY"
        Variables(7).Valor = "5"
        Variables(7).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(7).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(8).Nombre = "ACCOUNT_CODE"
        Variables(8).Valor = "LORMETIX"
        Variables(8).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(8).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(9).Nombre = "STAGING_LOC_CODE"
        Variables(9).Valor = Nothing
        Variables(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(9).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(10).Nombre = "DOOR_CODE"
        Variables(10).Valor = Nothing
        Variables(10).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(10).Longitud = 12

        Variables.Add(New VariablesEasy_Class)
        Variables(11).Nombre = "ROUTE_CODE"
        Variables(11).Valor = Nothing
        Variables(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(11).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(12).Nombre = "STOP_NUMBER"
        Variables(12).Valor = STOP_NUMBER.ToString
        Variables(12).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(12).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(13).Nombre = "CARRIER_CODE"
        Variables(13).Valor = Nothing
        Variables(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(13).Longitud = 20

        Variables.Add(New VariablesEasy_Class)
        Variables(14).Nombre = "CONTAINERTYPE_CODE"
        Variables(14).Valor = Nothing
        Variables(14).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(14).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(15).Nombre = "DOCUMENT"
        Variables(15).Valor = Nothing
        Variables(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(15).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(16).Nombre = "TRANSPORT_TYPE"
        Variables(16).Valor = Nothing
        Variables(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(16).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(17).Nombre = "SOURCE"
        Variables(17).Valor = Nothing
        Variables(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(17).Longitud = 50

        Variables.Add(New VariablesEasy_Class)
        Variables(18).Nombre = "DELIVERY_INST"
        Variables(18).Valor = Nothing
        Variables(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(18).Longitud = 255

        Variables.Add(New VariablesEasy_Class)
        Variables(19).Nombre = "ALLOCATE_DATE"
        ' As in _Salidas, the dates are passed as Date values, and each reads the clock
        ' separately.
        Variables(19).Valor = Now
        Variables(19).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(19).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(20).Nombre = "PROCESS_DATE"
        Variables(20).Valor = Now
        Variables(20).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(20).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(21).Nombre = "SHIPPING_DATE"
        Variables(21).Valor = Now
        Variables(21).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(21).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(22).Nombre = "PLANNED_LOAD_DATE"
        Variables(22).Valor = Now
        Variables(22).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(22).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(23).Nombre = "CONTAINERS"
        Variables(23).Valor = Nothing
        Variables(23).Formato = EasyWMSClass.TipoDato.Decimales
        Variables(23).Longitud = 12
        Variables(23).Decimales = 5

        Variables.Add(New VariablesEasy_Class)
        Variables(24).Nombre = "VERIFY_STOCK"
        Variables(24).Valor = intVERIFY_STOCK.ToString
        Variables(24).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(24).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(25).Nombre = "FOLLOW_SEQUENCE"
        Variables(25).Valor = intFOLLOW_SEQUENCE.ToString
        Variables(25).Formato = EasyWMSClass.TipoDato.Booleano
        Variables(25).Longitud = 1

        Variables.Add(New VariablesEasy_Class)
        Variables(26).Nombre = "RELEASE_DATE"
        Variables(26).Valor = Now
        Variables(26).Formato = EasyWMSClass.TipoDato.FechaHora
        Variables(26).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(27).Nombre = "SUPPLIER_CODE"
        Variables(27).Valor = Nothing
        Variables(27).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(27).Longitud = 20

        Variables.Add(New VariablesEasy_Class)
        Variables(28).Nombre = "AUTO_RESERVE_DATE"
        Variables(28).Valor = Nothing
        Variables(28).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(28).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(29).Nombre = "VALID_DATE"
        Variables(29).Valor = Nothing
        Variables(29).Formato = EasyWMSClass.TipoDato.Fecha
        Variables(29).Longitud = 14

        Variables.Add(New VariablesEasy_Class)
        Variables(30).Nombre = "WAREHOUSE_CODE_DEST"
        Variables(30).Valor = Nothing
        Variables(30).Formato = EasyWMSClass.TipoDato.Alfanumerico
        Variables(30).Longitud = 10

        Variables.Add(New VariablesEasy_Class)
        Variables(31).Nombre = "NUM_LINES"
        Variables(31).Valor = "1"
        Variables(31).Formato = EasyWMSClass.TipoDato.Numerico
        Variables(31).Longitud = 10

        '------------------------------------------------------------------------------------------------
        '------------------------------- Detalle de Datos SOR09----------------------------------------------------
        '------------------------------------------------------------------------------------------------
        index = 32

        ' Detail carriers start at index 32, right after the 32 header fields (indexes 0 to 31),
        ' and each pass adds one more, so item i's details sit on Variables(32 + i). Three items
        ' give carriers 32, 33 and 34 and a list of 35 entries.
        For i = 0 To _listaDatos.Count - 1
            ' This is the carrier for item i. It is added before that item's detail fields are
            ' built, so Variables(index) already exists when the list is attached.
            Variables.Add(New VariablesEasy_Class)

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(0).Nombre = "DETAIL_LINE_START"
            VarDetail(0).Valor = "/"
            VarDetail(0).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(0).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(1).Nombre = "LINE_NUMBER"
            ' LINE_NUMBER is the Integer i + 1, so lines are numbered 1, 2, 3 in list order.
            VarDetail(1).Valor = i + 1
            VarDetail(1).Formato = EasyWMSClass.TipoDato.Numerico
            VarDetail(1).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(2).Nombre = "PRODUCT_CODE"
            ' The product code and quantity below are the only detail values that change from item
            ' to item.
            VarDetail(2).Valor = _listaDatos(i).productCode
            VarDetail(2).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(2).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(3).Nombre = "LOT_CODE"
            VarDetail(3).Valor = Nothing
            VarDetail(3).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(3).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(4).Nombre = "QUANTITY"
            ' The item's quantity goes straight into Valor, as in _Salidas.
            VarDetail(4).Valor = _listaDatos(i).cantidad
            VarDetail(4).Formato = EasyWMSClass.TipoDato.Decimales
            VarDetail(4).Longitud = 12
            VarDetail(4).Decimales = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(5).Nombre = "EAN_CODE"
            VarDetail(5).Valor = Nothing
            VarDetail(5).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(5).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(6).Nombre = "SERIAL_NO"
            VarDetail(6).Valor = Nothing
            VarDetail(6).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(6).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(7).Nombre = "EXPIRATION_DATE"
            VarDetail(7).Valor = Nothing
            VarDetail(7).Formato = EasyWMSClass.TipoDato.Fecha
            VarDetail(7).Longitud = 14

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(8).Nombre = "SHELF_DAYS"
            VarDetail(8).Valor = Nothing
            VarDetail(8).Formato = EasyWMSClass.TipoDato.Numerico
            VarDetail(8).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(9).Nombre = "UOM_CODE"
            VarDetail(9).Valor = "UN"
            VarDetail(9).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(9).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(10).Nombre = "REQUIRED_TO_SHIP"
            VarDetail(10).Valor = "0"
            VarDetail(10).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(10).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(11).Nombre = "COMMENT"
            VarDetail(11).Valor = Nothing
            VarDetail(11).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(11).Longitud = 255

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(12).Nombre = "IS_CRITICAL"
            VarDetail(12).Valor = "0"
            VarDetail(12).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(12).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(13).Nombre = "CUSTSP_LINE_NO"
            VarDetail(13).Valor = Nothing
            VarDetail(13).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(13).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(14).Nombre = "EXPECTED_DATE"
            VarDetail(14).Valor = Nothing
            VarDetail(14).Formato = EasyWMSClass.TipoDato.Fecha
            VarDetail(14).Longitud = 14

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(15).Nombre = "CUSTOMER_CODE"
            VarDetail(15).Valor = Nothing
            VarDetail(15).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(15).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(16).Nombre = "REQUIRE_STATUS_CODE"
            ' Every line repeats the status derived from the first item.
            VarDetail(16).Valor = REQUIRE_STATUS_CODE
            VarDetail(16).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(16).Longitud = 3

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(17).Nombre = "REJECT_STATUS_CODE"
            VarDetail(17).Valor = Nothing
            VarDetail(17).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(17).Longitud = 3

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(18).Nombre = "OWNER_CODE"
            VarDetail(18).Valor = "LORMETIX"
            VarDetail(18).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(18).Longitud = 12

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(19).Nombre = "PREF_REQ_STATUS_CODE"
            VarDetail(19).Valor = Nothing
            VarDetail(19).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(19).Longitud = 3

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(20).Nombre = "CONTAINER_NO"
            ' Always Nothing here, because no pallet is taken for these lines.
            VarDetail(20).Valor = CONTAINER_NO
            VarDetail(20).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(20).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(21).Nombre = "QUANTITY_TO_RESERVE"
            VarDetail(21).Valor = Nothing
            VarDetail(21).Formato = EasyWMSClass.TipoDato.Decimales
            VarDetail(21).Longitud = 12
            VarDetail(21).Decimales = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(22).Nombre = "SERIE_CONTROL"
            VarDetail(22).Valor = "0"
            VarDetail(22).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(22).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(23).Nombre = "SALE_PRICE"
            VarDetail(23).Valor = Nothing
            VarDetail(23).Formato = EasyWMSClass.TipoDato.Decimales
            VarDetail(23).Longitud = 12
            VarDetail(23).Decimales = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(24).Nombre = "LABELS_NO"
            VarDetail(24).Valor = Nothing
            VarDetail(24).Formato = EasyWMSClass.TipoDato.Numerico
            VarDetail(24).Longitud = 3

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(25).Nombre = "CONTAINERTYPE_CODE"
            VarDetail(25).Valor = Nothing
            VarDetail(25).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(25).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(26).Nombre = "SUBSTITUTE_PROD_CODE"
            VarDetail(26).Valor = Nothing
            VarDetail(26).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(26).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(27).Nombre = "PREFERABLE_UOM_CODE"
            VarDetail(27).Valor = Nothing
            VarDetail(27).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(27).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(28).Nombre = "MIN_SHELF_LIFE"
            VarDetail(28).Valor = Nothing
            VarDetail(28).Formato = EasyWMSClass.TipoDato.Decimales
            VarDetail(28).Longitud = 12
            VarDetail(28).Decimales = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(29).Nombre = "ROUND_CONTROL"
            VarDetail(29).Valor = "1"
            VarDetail(29).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(29).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(30).Nombre = "MIXED_LOGISTIC"
            VarDetail(30).Valor = "1"
            VarDetail(30).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(30).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(31).Nombre = "QUALITY"
            VarDetail(31).Valor = Nothing
            VarDetail(31).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(31).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(32).Nombre = "BEST_BEFORE_DATE"
            VarDetail(32).Valor = Nothing
            VarDetail(32).Formato = EasyWMSClass.TipoDato.Fecha
            VarDetail(32).Longitud = 14

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(33).Nombre = "LOCATION_LABEL"
            VarDetail(33).Valor = Nothing
            VarDetail(33).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(33).Longitud = 20

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(34).Nombre = "CATCH_WEIGHT"
            VarDetail(34).Valor = "0"
            VarDetail(34).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(34).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(35).Nombre = "SUSTITUTE_QTTY"
            VarDetail(35).Valor = SUSTITUTE_QTTY
            VarDetail(35).Formato = EasyWMSClass.TipoDato.Decimales
            VarDetail(35).Longitud = 12
            VarDetail(35).Decimales = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(36).Nombre = "DISABLE_ALT_PRODUCT"
            VarDetail(36).Valor = "1"
            VarDetail(36).Formato = EasyWMSClass.TipoDato.Booleano
            VarDetail(36).Longitud = 1

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(37).Nombre = "ALT_UOM_CODE"
            VarDetail(37).Valor = Nothing
            VarDetail(37).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(37).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(38).Nombre = "FROM_FACTOR"
            VarDetail(38).Valor = Nothing
            VarDetail(38).Formato = EasyWMSClass.TipoDato.Numerico
            VarDetail(38).Longitud = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(39).Nombre = "TO_FACTOR"
            VarDetail(39).Valor = Nothing
            VarDetail(39).Formato = EasyWMSClass.TipoDato.Numerico
            VarDetail(39).Longitud = 5

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(40).Nombre = "SIZE_CODE"
            VarDetail(40).Valor = Nothing
            VarDetail(40).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(40).Longitud = 10

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(41).Nombre = "COLOR_CODE"
            VarDetail(41).Valor = Nothing
            VarDetail(41).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(41).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(42).Nombre = "SOURCE"
            VarDetail(42).Valor = Nothing
            VarDetail(42).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(42).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(43).Nombre = "VERSION_CODE"
            VarDetail(43).Valor = Nothing
            VarDetail(43).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(43).Longitud = 50

            VarDetail.Add(New VariablesEasy_Class)
            VarDetail(44).Nombre = "RESERVE_MARK"
            VarDetail(44).Valor = Nothing
            VarDetail(44).Formato = EasyWMSClass.TipoDato.Alfanumerico
            VarDetail(44).Longitud = 1

            'Se agrega la colección de subregistros al registro 
            Variables(index).Detalle = VarDetail

            'Limpia la variable
            VarDetail = Nothing
            ' A fresh list for each pass gives every carrier its own detail list. Reusing the old
            ' one would make all carriers share it, and the VarDetail(0) to VarDetail(44)
            ' assignments would overwrite the previous item's fields.
            VarDetail = New List(Of VariablesEasy_Class)

            ' index advances once per item, so it always equals 32 + i at the top of the loop.
            index += 1

        Next

        ' All carriers, one per item, belong to this single record.
        Registros(0).Registro = Variables 'Agrega el primer registro con la construcción del primer Dataset

        ' The result of GeneraArchivo is returned as Object. SalidasPorProducto converts it to
        ' String.
        Return EasyWMSClass.GeneraArchivo(Registros) 'Fija el retorno de la función al Método GeneraArchivo del Modulo de interfaz
    End Function

    ''' <summary>
    ''' Returns the pallet ID from characters 1890 to 1939 of a SOR confirmation, with offsets
    ''' counted across the whole file.
    ''' </summary>
    Private Function _MensajeSOR(ByVal _Mensaje As String) As String
        ' The helper is used only to turn the SSCC back into a pallet ID.
        Dim EasyClass As New EasyWMS_Class
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd
        Dim IDPallet As String
        ' The file must hold at least 1940 characters, line breaks included, or Substring throws
        ' ArgumentOutOfRangeException.
        IDPallet = (tabla.Substring(1890, 50).Trim)
        objStreamReader.Close()
        ' The ID is trimmed before conversion and again after it.
        Return EasyClass.ConvierteSSCCAPallet(IDPallet).Trim
    End Function

    ''' <summary>
    ''' CCO and CSO files hold the container at offset 10, while CON files hold it one character
    ''' later.
    ''' </summary>
    Private Function _MensajeCCO(ByVal _Mensaje As String) As String
        Dim EasyClass As New EasyWMS_Class
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd
        Dim IDPallet As String
        ' The 50-character slice is converted untrimmed, and only the converted result is trimmed.
        ' A file shorter than 60 characters throws.
        IDPallet = EasyClass.ConvierteSSCCAPallet(tabla.Substring(10, 50))
        objStreamReader.Close()
        EasyClass = Nothing
        Return IDPallet.Trim
    End Function

    ''' <summary>
    ''' CON files hold the container at offset 11, one character later than CCO and CSO files.
    ''' </summary>
    Private Function _MensajeCON(ByVal _Mensaje As String) As String
        Dim EasyClass As New EasyWMS_Class
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd
        Dim IDPallet As String
        ' The slice starts at 11, so the file must hold at least 61 characters.
        IDPallet = EasyClass.ConvierteSSCCAPallet(tabla.Substring(11, 50))
        objStreamReader.Close()
        EasyClass = Nothing
        Return IDPallet.Trim
    End Function

    ''' <summary>
    ''' Unlike the other readers, this returns a sentence around the pallet ID instead of the bare
    ''' ID.
    ''' </summary>
    Private Function _MensajeCSO(ByVal _Mensaje As String) As String
        Dim EasyClass As New EasyWMS_Class
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd
        Dim IDPallet As String
        ' The same slice as in _MensajeCCO, converted before trimming.
        IDPallet = EasyClass.ConvierteSSCCAPallet(tabla.Substring(10, 50))
        objStreamReader.Close()
        EasyClass = Nothing
        ' The pallet ID follows a fixed prefix, so callers must strip the text to get the bare ID.
        Return "Contenedor confirmado " & IDPallet.Trim
    End Function

    ''' <summary>
    ''' The error text is built from characters 0 to 49 (document), 520 to 525 (six-character code)
    ''' and 526 to 780 (message). The file must be at least 781 characters long or Substring throws.
    ''' _NombreDocumento receives only the first 48 characters.
    ''' </summary>
    Private Function _MensajeEIM(ByVal _Mensaje As String, ByRef _NombreDocumento As String) As String
        ' The file name is checked before the folder is joined, as in every reader.
        Dim ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivosWebS").GetValue(0) & NombreArchivoInterfaz(_Mensaje)
        Dim objStreamReader As New StreamReader(ruta)
        Dim tabla As String = objStreamReader.ReadToEnd
        ' The three parts are trimmed and joined with single spaces. For example, a document
        ' "ABC", a code "123456" and a message "Campo invalido" give "Error en documento ABC
        ' 123456 Campo invalido".
        Dim tipoError As String = "Error en documento " & (tabla.Substring(0, 50)).ToString.Trim & " " & (tabla.Substring(520, 6)).ToString.Trim & " " & (tabla.Substring(526, 255)).ToString.Trim
        ' Only 48 characters are taken here, while the message above uses 50 from the same start,
        ' so the two can differ when the last two characters are not spaces.
        _NombreDocumento = ((tabla.Substring(0, 48)).ToString.Trim)
        objStreamReader.Close()
        ' The joined text is trimmed once more, which removes the trailing space left when the
        ' message part is empty.
        Return tipoError.Trim
    End Function

#Enable Warning BC42016 ' Conversión de "Objeto" a "String".
#End Region

#Region "Funciones Auxiliares"

    ''' <summary>
    ''' The message type is the first three characters of the name, trimmed, so callers must supply
    ''' at least three characters.
    ''' </summary>
    Private Function TipoMensaje(ByVal _cadena As String) As String
        ' For example, "SOR09x.txt" gives "SOR" and "CC x" gives "CC". A Nothing argument throws
        ' NullReferenceException.
        Return _cadena.Substring(0, 3).Trim
    End Function

    ''' <summary>
    ''' Only a bare file name is accepted. Empty names, names with any directory or drive part, and
    ''' names made only of dots throw ArgumentException, so joined paths never point to another
    ''' folder.
    ''' </summary>
    Private Function NombreArchivoInterfaz(ByVal _nombre As String) As String
        ' For example, "SOR09.txt" passes, while "..\SOR09.txt" and "C:\a.txt" fail because
        ' GetFileName returns something different. "..." fails because nothing is left once the
        ' dots are trimmed.
        If String.IsNullOrEmpty(_nombre) OrElse Path.GetFileName(_nombre) <> _nombre OrElse _nombre.Trim("."c).Length = 0 Then
            ' The exception names the parameter, and every caller lets it propagate except
            ' ProcesaDocumento, which turns it into "3".
            Throw New ArgumentException("Nombre de archivo no valido", "_nombre")
        End If
        ' A valid name is returned unchanged, so callers join exactly what they were given.
        Return _nombre
    End Function

    ''' <summary>
    ''' Returns the stored required quantity of sub-detail 1 of the given detail, or 0 when the row
    ''' is missing.
    ''' </summary>
    Private Function _regresaCantidadRequeridaDS(ByVal IDDOcumentoSalida As String, ByVal IDDetalleSalida As Integer) As Double


        ' The lookup object gets the full key: document, detail and sub-detail 1.
        Dim DS As DataSet
        Dim obj = New DetalleSalida_Class
        obj.IDDocumentoSalida = IDDOcumentoSalida
        obj.IDDetalleSalida = IDDetalleSalida
        obj.IDSubDetalleSalida = 1
        ' SeleccionaLlave returns a DataSet, and its first table is read without checking that the
        ' table exists.
        DS = obj.SeleccionaLlave

        ' Only the first row is read, so if several rows match, the rest are ignored.
        If DS.Tables(0).Rows.Count > 0 Then
            ' ToString and CDbl both use the current culture, so a stored 12.5 converts back on
            ' the same server. A DBNull value becomes an empty string, which CDbl cannot convert,
            ' so it throws InvalidCastException.
            Return CDbl(DS.Tables(0).Rows(0)("CantidadRequerida").ToString)
        Else
            ' A missing row gives 0, and ActualizaDetalleSalida stores that as the required
            ' quantity.
            Return 0
        End If

    End Function


#End Region


End Class
