' Holds state for the whole process as public module members: a user object, a long list of
' untyped slots, a list of PanelControl slots, a list of Control slots, two constants and some
' configuration variables. The module has no methods, so nothing checks or orders access. Any code
' in the assembly reads and writes these members directly, and their values last for the life of
' the process.
Imports System.Data.SqlClient
Imports DevExpress.Data.Mask
Imports DevExpress.XtraEditors

Namespace BusinessLayer
    ''' <summary>
    ''' A module with no access modifier is Friend, so its public members are visible only inside
    ''' this assembly. VB lets them be used without the module name.
    ''' </summary>
    Module Cls_GlobalObjects

#Region "Objetos Publicos"

#Region "Publicos"
        ''' <summary>
        ''' One shared instance, created when the module is first touched. Any code that changes its
        ''' fields changes them for every other user.
        ''' </summary>
        Public objUserLogin As New ObjectLayer.UsuarioDto
        ''' <summary>
        ''' This whole list has no As clause, so each name is typed Object, can hold any value and
        ''' stays Nothing until assigned. dxModIngreso, dxModSalida, dxOpGeneral and dxModIngMatEmp
        ''' belong to this untyped list, not to the PanelControl list below.
        ''' </summary>
        Public dsMatrizGeneral, dsUnidadMedida, dsSistemasControl,
            dsFases, dsActividades, dsCajas, dsTareas, dsCumpTareas,
            dsHr, dsOptHR, dsRegLudica, dsProceso, dsCriba, dsSorter, dsDecanter_Tricanter,
            dsEnvasado, dsLavadora_de_Botellas_Ultrasonicas, dsTunel_de_Escaldado, dsMarmita_de_Coccion,
            dsNucleador, dsRegenerador_N0_1, dsAlmibarador, dsRegenerador_N0_2, dsCamara_de_Agua, dsAutoclave_N1,
            dsComplex_N1, dsHermetizador, dsSerafin_1, dsSerafin_2, dsTunel_de_Enfriado, dsTemplador,
            dsAutoclave_N2, dsComplex_N2, dsEstacion_de_Flameado_y_Secado, dsEstacion_de_lavado_y_desinfeccion,
            dsEtiquetadora, dsCodificadora, dsPaletizadora, dsEncubadora, dsTermofusor,
            dsREGASEP, dsRegArea, dsLvl2, dsRegFrecuencia,
            dsDatos, dsDatosOpt, dsRegGHE, dsRegIPER, dsSalud, dsBiomet, dsBase, dsNomina,
            dsRecargosColp, dsFeriadosColp, dsPeriodos, dsRecargosVen, dsFeriadosVen, dsCargos, dsTipoMoneda,
            dsConceptosNomina, dsTiposNomina, dsCuentas, dsPorcentajePrestacionales, dsProdGeneral, dsProductos, dsTiposProducto,
            dsMuestraDefinicion, dsMuestraProcesamiento, dsMuestraControlCalidad, dsTiposAguas, dsEjemplaresArchivo,
            dsMuestraRecuentoESPO, dsMuestraRecuento, dsMuestraOrigenRecibo, dsLiberacionTituloMuestras,
            dsSegRiesgoPlaga, dsRegSegRiesgoPlaga, dsPuntos, dsRegFumigacionPest,
            dsClientes, dsPrecios, dsCuentasContables, dsPresupuesto, dsAnexar, dsRegDilExt, dsExtraccion,
            dsPlanificacion, dsStock, dsMedios, dsLotes, dsSimbolos, dsTirillas,
            dsInventa, dsGhe, dsWksAdmin, dsGHEFinal, dsEpp, dsEQPReq, dsRegTel, dsAcueducto,
            dsEduSanAlm, dsEduSanAseo, dsEduSanLav, dsSegAlt, dsEduSanTemp, dsPlagas, dsAnexoEps, dsAnexoEpm,
            dsVehiculos, dsPrevMant, dsPrevM2, dsPrevM3, dsRegMant, dsPrepropagacion, dsSaneamientoEQPI,
            dsReprogramacionProgramada, dsReprogramacionEjecutada, dsControlProgramado, dsControlEjecutado, dsAlistamientoDesp,
            dsAlmacen, dsCatalogoProductos, dsEmpaque, dsZonaProductoNoConforme, dsLavadoBotas, dsRecoAreaPrevGmp,
            dsRecoAreaProSan, dsRecoAreaVesComp, dsRecoAreaProduc, dsRecoAreaAlmac, dsRegAlmacenamiento, dsRegCodifCajas,
            dxModIngreso, dxModSalida, dxOpGeneral, dsReqEmpaq, dsListaVerfEmp, dsIngProduc, dsSalProduc,
            dxModIngMatEmp, dsOrdIngMatEmp, dsMatEmpaqIn, dsMatEmpaqOut,
            dsOrdenCompra, dsOrdenContratacion, dsOrdenProduccion,
            dsCalibracion, dsConciliacion, dsVarificacion, dsHojasVida, dsExcepcion,
            dsCapacitacion, dsProcedimiento, dsAnexo, dsRequis, dsSubReq, dsClaus, dsSubCla, dsActividadesReq, dsAuditEstSST, dsManProcSST, dsPqrf,
            dsVemp, dsEmpAbast, dsCalibracionEmpBalanza, dsCalibracionEmpTerm,
            dsProgramaCapacitacion, dsMatrizCapacitacion, dsReinduccion, dsSeguimientoCapacitacion,
            dsTsm, dx_TsmUsers, dx_TsmTecnico, dx_TsmEnvases, dx_TsmPlaneacion,
            dsCiclos, dsTemp, dsGrafica, dsTemperaturas, dsPlagasPH,
            dsEstudiosLaborales,
            dsRegReal, dsRemision, dsTiquetera

        ''' <summary>
        ''' The final As PanelControl applies to every name in this declaration, including Ciclos.
        ''' Each starts as Nothing until code assigns a panel.
        ''' </summary>
        Public dx_Cajas, dx_Tareas, dx_TareasxCajasControl,
            dx_Fases, dx_Actividades,
            dx_Proceso, dx_Criba, dx_Sorter, dx_Decanter_Tricanter,
            dx_Envasado, dx_Lavadora_de_Botellas_Ultrasonicas, dx_Tunel_de_Escaldado, dx_Marmita_de_Coccion,
            dx_Nucleador, dx_Regenerador_N0_1, dx_Almibarador, dx_Regenerador_N0_2, dx_Camara_de_Agua, dx_Autoclave_N1,
            dx_Complex_N1, dx_Hermetizador, dx_Serafin_1, dx_Serafin_2, dx_Tunel_de_Enfriado, dx_Templador,
            dx_Autoclave_N2, dx_Complex_N2, dx_Estacion_de_Flameado_y_Secado, dx_Estacion_de_lavado_y_desinfeccion,
            dx_Etiquetadora, dx_Codificadora, dx_Paletizadora, dx_Encubadora, dx_Termofusor, dx_Particularidades, dx_ParticularidadesServicios,
            dx_REGASEP, dx_RegArea, dx_Lvl2, dx_RegFrecuencia,
            dx_Matriz, dx_Unimed, dx_SisControl, dx_StdSam, dx_Pre_Est, dx_Est_App, dx_Est_Limp_Des, dx_Cont_Nor_Bio,
            dx_Lmp_Pre_Admin, dx_Intf, dx_Acond, dx_Añadiduras_Alt, dx_Alt_x_Tramp, dx_GHE, dxGHEFinal, dx_ReqGes,
            dx_RegGHE, dx_RegIPER, dx_Salud, dx_RegTel, dx_Biomet,
            dx_Nomina, dx_Base, dx_RecargosColp, dx_FeriadosColp, dx_Periodos, dx_RecargosVen, dx_FeriadosVen, dx_Cargos,
            dx_TipoMoneda, dx_ConceptosNomina, dx_TiposNomina, dx_Cuentas, dx_PorcentajePrestacionales,
            dx_MuestraDefinicion, dx_MuestraProcesamiento, dx_MuestraControlCalidad, dx_TiposAguas, dx_EjemplaresArchivo,
            dx_MuestraRecuentoESPO, dx_MuestraRecuento, dx_MuestraOrigenRecibo, dx_LiberacionTituloMuestras,
            dx_SegRiesgoPlaga, dx_RegSegRiesgoPlaga, dx_Puntos, dx_RegFumigacionPest,
            dx_Clientes, dx_Precios, dx_CuentasContables, dx_SegClientes,
            dx_Planificacion, dx_Extraccion, dx_Medios, dx_Insumos, dx_Simbolos, dx_Tirillas,
            dx_Inventa, dx_WksAdmin, dx_HV,
            dx_Vemp, dx_EmpAbast, dx_CalEmpB, dx_CalEmpT, dx_Estudios, dx_Transporte, dx_RegAlistamientoTransp, dx_RegAseoTransp,
            dx_Mantenimiento, dx_prevm2, dx_reg_mantenimientos, dx_Pre_Proag, dx_AsMant,
            dx_Inventario, dx_AlistamientoDesp, dx_Cuarentena, dx_CN, dx_Zpnc, dx_Reproceso, dx_Zrdv, dx_Salida,
            dx_AreaComp, dx_RAP, dx_RAPS, dx_Alistamiento,
            dx_ReqEmpaq, dx_ListaVerfEmp, dx_ListaVerfEmpBotas, dx_IngProduc, dx_SalProduc,
            dx_OrdIngMatEmp, dx_MatEmpaq,
            dx_OC, dx_OCo,
            dx_Calibracion, dx_Conciliacion, dx_Verificacion, dx_AnexDil,
            dx_Procedimiento, dx_Anexo, dx_Capacitacion, dx_Req, dx_SubReq, dx_Clau, dx_SubCla, dx_ActividadesReq, dx_AuditEstSST, dx_ManProcSST, dx_Pqrf,
            dx_ProgramaCapacitacion, dx_Reinduccion, dx_MatrizCapacitacion, dx_SeguimientoCapacitacion,
            Ciclos, dx_Temp,
            dx_estudioslaborales, dx_validacionestudios,
            dx_RegReal, dx_Remision, dx_Tiquetera As PanelControl
#End Region

#Region "Controles"

        ''' <summary>
        ''' Every name in this list is typed Control and starts as Nothing.
        ''' </summary>
        Public foc_fecha, foc_fecha2, foc_fecha3, foc_fecha4, foc_fecha5, foc_fecha6, foc_mes, foc_hora, foc_fileName,
            foc_empresa, foc_unidadMedida, foc_contenedor, foc_producto, foc_maquina, foc_ingredientes, foc_adit, foc_patlog,
            foc_area, foc_frecuencia, foc_malla, foc_client, foc_plan, foc_resp As Control
#End Region

#End Region

#Region "Constantes Publicas"
        ''' <summary>
        ''' Constants are copied into the calling code at compile time, so changing one means
        ''' rebuilding every assembly that uses it.
        ''' </summary>
        Public Const ApCaption As String = " "
        Public Const ApCaptionV5 As String = " "

#End Region

#Region "Configuracion"

#Region "Variables Publicas"

        ''' <summary>
        ''' WVer and LvVer start at 0 until code assigns them.
        ''' </summary>
        Public WVer As Double
        Public LvVer As Double
        ''' <summary>
        ''' An upper bound of 5 gives six Object slots, indexed 0 to 5, each starting as Nothing.
        ''' </summary>
        Public UserRes(5) As Object
        ''' <summary>
        ''' Resol and idDevice start at 0, and ModuleName, DeviceResolution and DeviceID start as
        ''' Nothing until assigned.
        ''' </summary>
        Public Resol As Integer
        Public ModuleName As String
        Public idDevice As Integer
        Public DeviceResolution As String
        Public DeviceID As String

#Region "Dto Usuario"

#End Region

#End Region

#End Region

#Region "Factory"

#End Region

    End Module
End Namespace
