' Plain data classes with public fields and no methods hold the contents of one presentation, with
' each region title naming the node of the record it holds. _Presentacion is the root: it owns one
' Empleado, with its nested Direccion, and one list for each repeating record kind. Nullable
' fields can stay Nothing, which keeps a missing value apart from zero. Every list and nested
' object is created together with its owner, so a new instance starts with empty lists rather than
' Nothing.
#Region "Nodo: 1.c. Datos/Datos_del_Empleado"
Public Class Empleado
    ''' <summary>
    ''' ULong is unsigned 64-bit, so the number can never be negative, and any leading zeros in the
    ''' source text are lost.
    ''' </summary>
    Public cuit As ULong
    Public tipoDoc As Int16
    Public apellido As String
    Public nombre As String
    Public direccion As New Direccion
    Public legajo As Int32
End Class

Public Class Direccion
    Public provincia As Int16
    ''' <summary>
    ''' All six fields, including nro and piso, are Strings, so non-numeric values such as letters
    ''' are kept as given; each one starts as Nothing.
    ''' </summary>
    Public cp, localidad, calle, nro, piso, dpto As String
End Class
#End Region

#Region "Nodo: 1.c. Datos/Cargas_de_Familia/Carga_de_Familia"
Public Class Cargas_Familia
    Public tipoDoc As Int16
    Public nroDoc As ULong
    Public apellido As String
    Public nombre As String
    ''' <summary>
    ''' Nullable fields stay Nothing when no value is set, unlike porcentajeDeduccion, which
    ''' defaults to 0.
    ''' </summary>
    Public fechaNac As Date?
    Public mesDesde As Int16?
    Public mesHasta As Int16?
    Public parentesco As Int16?
    Public vigenteProximosPeriodos As Char?
    Public fechaLimite As Date?
    Public porcentajeDeduccion As Int16
End Class
#End Region

#Region "Nodo: 1.c. Datos/Ganancias_y_Liquidaciones_de_Otros_Empleadores_Entidades/Ganancia_y_Liquidacion_de_Otro_Empleador/Detalle_de_Ingresos_y_Aportes/Ingresos_Aportes"
Public Class Ingresos_Aportes
    ''' <summary>
    ''' The amounts below are Decimal, so sums of money keep exact cents without binary rounding.
    ''' </summary>
    Public mes As UInt16
    Public obraSoc As Decimal
    Public segSoc As Decimal
    Public sind As Decimal
    Public ganBrut As Decimal
    Public retGan As Decimal
    Public retribNoHab As Decimal
    Public ajuste As Decimal
    Public exento As Decimal
    Public sac As Decimal
    Public horasExtGr As Decimal
    Public horasExtEx As Decimal
    Public matDid As Decimal
    Public viaticos As Decimal
    Public remuneracionesJudiciales As Decimal
End Class

Public Class Otros_Empleadores_Entidades
    Public cuit As ULong?
    Public denominacion As String
    ''' <summary>
    ''' Each employer gets its own list, created with the object, so monthly rows can be added at
    ''' once.
    ''' </summary>
    Public ingresosAportes As New List(Of Ingresos_Aportes)
End Class
#End Region

#Region "Nodo: 1.c. Datos/Deducciones/Deducciones_Corrientes_y_Susceptibles_de_Devolucion/Deduccion"
Public Class Deducciones
    Public tipo As UInt16
    Public tipoDoc As UInt16?
    Public nroDoc As ULong?
    Public denominacion As String
    Public descBasica As String
    Public descAdicional As String
    Public montoTotal As Decimal
    ''' <summary>
    ''' Each deduction owns its own list of month ranges, which starts empty.
    ''' </summary>
    Public periodos As New List(Of Periodo)
End Class

Public Class Periodo
    Public mesDesde As UInt16?
    Public mesHasta As UInt16?
    Public montoMensual As Decimal?
End Class

Public Class Deducciones_Detalles
End Class
#End Region

#Region "Nodo: 1.c. Datos/Retenciones_Percepciones_y_Pagos_a_Cuenta/Retencion_Percepcion_Pago_a_Cuenta"
''' <summary>
''' This class inherits every field of Deducciones, including the periodos list, and adds none of
''' its own.
''' </summary>
Public Class Retenciones_Percepciones_Pagos
    Inherits Deducciones
End Class

Public Class RetPerPagos_Detalles
End Class
#End Region

#Region "Nodo: 1.c. Datos/Ajustes/Ajuste"
''' <summary>
''' Unlike Deducciones, tipo and montoTotal are nullable here, and there is no periodos list.
''' </summary>
Public Class Ajustes
    Public tipo As UInt16?
    Public cuit As ULong?
    Public denominacion As String
    Public descBasica As String
    Public descAdicional As String
    Public montoTotal As Decimal?
End Class

Public Class Ajustes_Detalles
End Class
#End Region

#Region "Nodo: 1.c. Datos/Datos_Adicionales"
Public Class Datos_Adicionales
    Public nombre As String
    Public valor As String
    Public mesDesde As Int16?
    Public mesHasta As Int16?
End Class
#End Region

''' <summary>
''' The root object: every collection is created with it, so loops over a new instance find empty
''' lists, not Nothing.
''' </summary>
Public Class _Presentacion
    Public nombreXml As String
    Public periodo As Int16
    Public nroPresentacion As Int16
    Public fechaPresentacion As Date
    Public empleado As New Empleado
    Public cargasFamilia As New List(Of Cargas_Familia)
    Public ganLiqOtrosEmpEnt As New List(Of Otros_Empleadores_Entidades)
    Public deducciones As New List(Of Deducciones)
    Public retPerPagos As New List(Of Retenciones_Percepciones_Pagos)
    Public ajustes As New List(Of Ajustes)
    Public datosAdicionales As New List(Of Datos_Adicionales)
End Class
