/*
 * Holds one phone event as public string fields plus two nested record tables of 51 rows each. For
 * either table, callers fill its staging fields and call Add. Add copies them into the first
 * vacant row, then blanks the staging fields for the next record.
 */
namespace CreateXMLFile
{
    public class VOIPPhoneEventProperties
    {
        public string ApplicationID;
        public string ProcessFunction;
        public string EventDate;
        public string EventTime;
        public string TAPILineNumber;
        public PhoneProcessType ProcessType;
        public PhoneProcessResult ProcessResult;

        public VOIPPhoneEventProperties()
        {
            ProcessType = new PhoneProcessType();
            ProcessResult = new PhoneProcessResult();
        }
        public class PhoneProcessType
        {
            public string PTType;
            public string PTExtension;

            public string[,] ProcessTypeArray;

            public PhoneProcessType()
            {
                // The table has 51 rows by 2 columns: column 0 holds the type and column 1 the
                // extension.
                ProcessTypeArray = new string[51, 2];
            }

            public void Add()
            {
                // Find vacant record index
                int rIdx = 0;
                for (int i = 0; i < ProcessTypeArray.GetLength(0); i++)
                {
                    // A row counts as vacant when column 0 is null or empty. A record added with
                    // an empty PTType is therefore taken over by the next Add.
                    if (string.IsNullOrEmpty(ProcessTypeArray[i, 0]))
                    {
                        rIdx = i;
                        break;
                    }
                }

                // If all 51 rows are filled, rIdx stays 0 and row 0 is replaced.
                ProcessTypeArray[rIdx, 0] = PTType;
                ProcessTypeArray[rIdx, 1] = PTExtension;

                // Staging fields become empty strings, not null.
                Clear();
            }

            public void Clear()
            {
                PTType = "";
                PTExtension = "";

            }
        }


        public class PhoneProcessResult
        {
            public string PRResult;
            public string PRExtension;
            public string PRDocument;
            public string PRDescription;


            public string[,] ProcessResultArray;

            public PhoneProcessResult()
            {
                // Columns are 0 for result, 1 for extension, 2 for document and 3 for description.
                ProcessResultArray = new string[51, 4];
            }

            public void Add()
            {
                // Find vacant record index
                int rIdx = 0;
                for (int i = 0; i < ProcessResultArray.GetLength(0); i++)
                {
                    // As with PhoneProcessType, an empty PRResult leaves its row open for reuse,
                    // and a full table makes the write go to row 0.
                    if (string.IsNullOrEmpty(ProcessResultArray[i, 0]))
                    {
                        rIdx = i;
                        break;
                    }
                }

                ProcessResultArray[rIdx, 0] = PRResult;
                ProcessResultArray[rIdx, 1] = PRExtension;
                ProcessResultArray[rIdx, 2] = PRDocument;
                ProcessResultArray[rIdx, 3] = PRDescription;

                Clear();
            }
            public void Clear()
            {
                PRResult = "";
                PRExtension = "";
                PRDocument = "";
                PRDescription = "";

            }
        }
    }
}
