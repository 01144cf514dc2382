/*
 * Turns a text option key into an action. Only "EXEC", in any letter case, does something: it runs
 * the task application through the core functions. Any other key raises an exception that names
 * it.
 */
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ServerZero.Classes
{
    public class CLS_MenuOptions
    {
        #region Propiedades

        public List<string> Parameters;

        #endregion Propiedades

        #region Metodos Public

        public void PerformOption(string OptionKey)
        {
            // A null or blank key becomes empty so that ToUpper cannot fail on null; it then
            // reaches the default branch and the error reads "<>".
            if (string.IsNullOrWhiteSpace(OptionKey))
            {
                OptionKey = string.Empty;
            }


            switch (OptionKey.ToUpper())
            {
                case "EXEC":
                    PerformExecuteApplication();
                    break;

                default:
                    throw new Exception(string.Format("No existe la opción <{0}>", OptionKey.Trim()));
            }
        }

        #endregion Metodos Public

        #region Metodos Private

        private void PerformExecuteApplication()
        {
            try
            {
                ServerZeroCore.Global.Funciones.ExecuteTaskApplication();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("PerformExecuteApplication: {0}", ex.Message));
            }
        }

        #endregion Metodos Private
    }
}
