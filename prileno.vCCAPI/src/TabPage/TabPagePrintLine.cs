using prileno.vCCAPI.Common;
using prileno.vCCAPI.User;

namespace prileno.vCCAPI.TabPage
{
    /// <summary>
    /// Defines an instance for one line for a 
    /// print job
    /// </summary>
    public class TabPagePrintLine
    {
        /// <summary>
        /// Header lines keep their text in Value with an empty Parameter, while chapter lines keep
        /// theirs in Parameter with an empty Value.
        /// </summary>
        private string m_Parameter;
        private string m_Value;
        private bool m_IsHeaderLine;
        private LineOptions m_LineOptions;

        /// <summary>
        /// Defines the options for one Printline
        /// </summary>
        public enum LineOptions
        {
            IsNormalLine,
            IsChapterLine
        }

        /// <summary>
        /// Gets or sets the parameter name.
        /// </summary>
        public string Parameter
        {
            get
            {
                return this.m_Parameter;
            }
            set
            {
                this.m_Parameter = value;
            }
        }

        /// <summary>
        /// Gets or sets the parameter value.
        /// </summary>
        public string Value
        {
            get
            {
                return this.m_Value;
            }
            set
            {
                this.m_Value = value;
            }
        }

        /// <summary>
        /// Gets or sets if the ParamaterLine is a header.
        /// </summary>
        public bool IsHeaderLine
        {
            get
            {
                return this.m_IsHeaderLine;
            }
            set
            {
                this.m_IsHeaderLine = value;
            }
        }

        /// <summary>
        /// Gets or sets some options for the new printline
        /// </summary>
        public LineOptions LineOption
        {
            get
            {
                return this.m_LineOptions;
            }
            set
            {
                this.m_LineOptions = value;
            }
        }

        /// <summary>
        /// Creates a new instance of the TabPagePrintLine for headers.
        /// </summary>
        /// <param name="headerline">the text of the header</param>
        public TabPagePrintLine(string headerline)
        {
            // LineOption is not set here, so a header line keeps the default IsNormalLine.
            this.m_IsHeaderLine = true;
            this.m_Parameter = string.Empty;
            this.m_Value = headerline;
        }

        /// <summary>
        /// Creates a new instance of the TabPagePrintLine class.
        /// </summary>
        public TabPagePrintLine(string parameter, string val)
        {
            // A normal line carries both a parameter name and its value, for example Parameter
            // "Name" with Value "Server01".
            this.m_LineOptions =  TabPagePrintLine.LineOptions.IsNormalLine;
            this.m_IsHeaderLine = false;
            this.m_Parameter = parameter;
            this.m_Value = val;
        }


        /// <summary>
        /// Creates a new instance of the TabPagePrintLine class.
        /// </summary>
        public TabPagePrintLine(string printline, TabPagePrintLine.LineOptions option)
        {
            // The text goes into Parameter and Value stays empty, so printers must read Parameter
            // for lines built this way.
            this.m_LineOptions = option;
            this.m_IsHeaderLine = false;
            this.m_Parameter = printline;
            this.m_Value = string.Empty;
        }
    }
}
