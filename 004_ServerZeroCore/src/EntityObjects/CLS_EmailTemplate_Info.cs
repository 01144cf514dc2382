/*
 * Holds one email template as five settable strings. FieldName carries one constant per property,
 * each equal to that property's name, so other code can refer to a field without writing a
 * literal.
 */
namespace ServerZeroCore.EntityObjects
{
    #region EmailTemplate

    public class CLS_EmailTemplate_Info
    {
        #region
        public class FieldName
        {
            public const string Key = "Key";
            public const string Receivers = "Receivers";
            public const string CC = "CC";
            public const string Subject = "Subject";
            public const string Body = "Body";
        }
        #endregion

        #region Logic & Attributes

        public string Key { get; set; }
        public string Receivers { get; set; }
        public string CC { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }

        #endregion
    }

    #endregion

}
