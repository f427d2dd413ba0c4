using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// One problem found by the system integrity check: its type, its description, and the data
    /// that HandleIntegrityError needs to mend it (a connection string, a table name, ...).
    /// </summary>
    public class IntegrityError
    {
        public IntegrityError(string NewID, string NewDescription, IntegrityErrorTypes NewErrorType)
            : this(NewID, NewDescription, NewErrorType, null)
        {
        }

        public IntegrityError(string NewID, string NewDescription, IntegrityErrorTypes NewErrorType, object NewErrorData)
        {
            ID = NewID;
            Description = NewDescription;
            ErrorType = NewErrorType;
            ErrorData = NewErrorData;
        }

        public string ID { get; set; }
        public string Description { get; set; }
        public IntegrityErrorTypes ErrorType { get; set; }
        public object ErrorData { get; set; }
    }

    public class IntegrityErrorList : List<IntegrityError>
    {
    }
}
