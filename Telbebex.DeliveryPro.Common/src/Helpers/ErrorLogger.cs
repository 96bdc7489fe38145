using System;
using System.Reflection;
using Telbebex.Common;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    /// <summary>
    /// Writes the delivery parts' errors into the program's error log (CommonModule.WriteError).
    /// </summary>
    public sealed class ErrorLogger
    {
        private static readonly ErrorLogger instance = new ErrorLogger();

        private ErrorLogger()
        {
        }

        public static ErrorLogger Instance
        {
            get { return instance; }
        }

        public void Write(Exception error, Assembly assembly)
        {
            CommonModule.WriteError(error, assembly.GetName().Name + ": " + error.TargetSite);
        }
    }
}
