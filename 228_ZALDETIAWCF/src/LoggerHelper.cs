// LoggerHelper, used by the message loggers' static constructors: the Common.Logging logger of a type, as the logging
// configuration sets it up (log4net's when its adapter is set).
using System;
using Common.Logging;

namespace ZALDETIA.WCF
{
    public static class LoggerHelper
    {
        public static ILog CreateLogger(Type type)
        {
            return LogManager.GetLogger(type);
        }
    }
}
