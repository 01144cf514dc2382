namespace ServerZeroCore.Global
{
    public class Enumeradores
    {
        /// <summary>
        /// First declared name of a value: ToString and Enum.GetName may return an alias (e.g. Compuesta for LISTA_DE_TAREAS).
        /// </summary>
        public static string Name(System.Enum Value)
        {
            foreach (var field in Value.GetType().GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
                if (field.GetValue(null).Equals(Value)) return field.Name;
            return Value.ToString();
        }

        /// <summary>
        /// The values run from 1 to 7 starting at Sunday, which is one more than System.DayOfWeek,
        /// so converting between them needs an offset; 0 means no day.
        /// </summary>
        public enum eDiasSemana
        {
            NINGUNO = 0,
            DOMINGO = 1,
            LUNES = 2,
            MARTES = 3,
            MIERCOLES = 4,
            JUEVES = 5,
            VIERNES = 6,
            SABADO = 7
        }

        /// <summary>
        /// Months are numbered 1 to 12, the same as DateTime.Month, so a cast works directly; 0
        /// means none.
        /// </summary>
        public enum eMeses
        {
            NINGUNO = 0,
            ENERO = 1,
            FEBRERO = 2,
            MARZO = 3,
            ABRIL = 4,
            MAYO = 5,
            JUNIO = 6,
            JULIO = 7,
            AGOSTO = 8,
            SEPTIEMBRE = 9,
            OCTUBRE = 10,
            NOVIEMBRE = 11,
            DICIEMBRE = 12
        }

        /// <summary>
        /// Modo de ejecución de las tareas programadas
        /// </summary>
        public enum eModoEjecucion
        {
            /// <summary>
            /// Tarea todavía no leída de la base de datos
            /// </summary>
            SIN_DEFINIR,
            /// <summary>
            /// Tarea programada convencional
            /// </summary>
            PROGRAMADO,
            /// <summary>
            /// Lista de tareas programadas, cuyo enlace se genera cuando se termina una tarea
            /// </summary>
            LISTA_DE_TAREAS,
            /// <summary>
            /// Tarea programada condicional
            /// </summary>
            CONDICIONAL,
            /// <summary>
            /// Tarea ejecutada por usuario
            /// </summary>
            POR_USUARIO,
            /// <summary>
            /// Tarea para reintentar la ejecución de una tarea
            /// </summary>
            REINTENTO,
            /// <summary>
            /// Tarea ejecutada en equipo remoto
            /// </summary>
            REMOTO
        }

        public enum ePeriodicidad
        {
            NINGUNO,
            FECHA_ESPECIFICA,
            DIARIO,
            SEMANAL,
            MENSUAL,
            /// <summary>
            /// Monitoreo
            /// </summary>
            MONITOREO,
            // Names used by the ServerZero window (same values)
            SinDefinir = NINGUNO, FechaEspecifica = FECHA_ESPECIFICA, Una_Vez = FECHA_ESPECIFICA, Diario = DIARIO, Semanal = SEMANAL, Mensual = MENSUAL, Monitoreo = MONITOREO
        }

        /// <summary>
        /// Values up to ULTIMA_SEMANA choose a week of the month; DIAS and ULTIMO_DIA choose days
        /// instead.
        /// </summary>
        public enum eReglasMensuales
        {
            NINGUNO,
            PRIMERA_SEMANA,
            SEGUNDA_SEMANA,
            TERCERA_SEMANA,
            CUARTA_SEMANA,
            ULTIMA_SEMANA,
            DIAS,
            ULTIMO_DIA
        }

        /// <summary>
        /// The values are implicit and follow declaration order, so reordering changes any stored
        /// or compared numbers.
        /// </summary>
        public enum eTaskStatus
        {
            /// <summary>
            /// Sin definir
            /// </summary>
            NONE,
            /// <summary>
            /// Exito
            /// </summary>
            OK,
            /// <summary>
            /// Fracaso
            /// </summary>
            ERROR,
            /// <summary>
            /// Fracaso, pero puede omitir la cadena de error
            /// </summary>
            RETRY_OK,
            /// <summary>
            /// Ha ocurrido un time out
            /// </summary>
            TIME_OUT
        }

        /// <summary>
        /// Tipo de tarea
        /// </summary>
        public enum eTipoTarea
        {
            /// <summary>
            /// Sin información
            /// </summary>
            NINGUNO,
            /// <summary>
            /// Tarea programada tipo: Ejecutar aplicación
            /// </summary>
            EJECUTAR_APLICACION,
            /// <summary>
            /// Tarea programada tipo: Lista de tareas
            /// </summary>
            LISTA_DE_TAREAS,
            /// <summary>
            /// Tarea tipo: Correo electrónico
            /// </summary>
            ENVIAR_CORREO,
            /// <summary>
            /// Tarea tipo: Notificación push
            /// </summary>
            ENVIAR_NOTIFICACION_PUSH,
            /// <summary>
            /// Tarea programada tipo: Monitorear aplicación
            /// </summary>
            MONITOREAR_APLICACION,
            /// <summary>
            /// Tarea programada tipo: Monitorear base de datos
            /// </summary>
            MONITOREAR_BASE_DE_DATOS,
            /// <summary>
            /// Tarea programada tipo: Monitorear equipo en red
            /// </summary>
            MONITOREAR_EQUIPO_EN_RED,
            /// <summary>
            /// Tarea programada tipo: Ejecutar proceso
            /// </summary>
            EJECUTAR_PROCESO,
            /// <summary>
            /// Tarea programada tipo: Solicitud de notificación
            /// </summary>
            SOLICITUD_DE_NOTIFICACION,
            /// <summary>
            /// Tarea programada tipo: SOLICITUD DE NOTIFICACIÓN POR WEB SERVICE
            /// </summary>
            SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE,
            // Names used by the ServerZero window (same values)
            Ninguna = NINGUNO, Compuesta = LISTA_DE_TAREAS, MonitorearAplicacion = MONITOREAR_APLICACION
        }
    }
}
