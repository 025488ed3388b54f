/*
 * Writes an HTML page to a file through chainable tag helpers built on StreamWriter. The
 * constructor opens the html element and Dispose closes it, so the page goes between construction
 * and Close or Dispose. Most helpers funnel into WriteTag or StartTag, which add the DefaultClass
 * attribute when one is set, then any extra attributes. Each returns the writer so calls can be
 * chained. Text and attribute values are written exactly as given.
 */
using System;
using System.IO;

namespace JALVETOR.Indolence
{
	/// <summary>
	/// &lt;html&gt; is written on construction and &lt;/html&gt; when the writer is closed or disposed.
	/// </summary>
	public class HtmlStreamWriter : StreamWriter
	{
        #region Constructors and Properties
		public HtmlStreamWriter( string filename ) : base( filename )
		{
            WriteLine("<html>");
		}

        public HtmlStreamWriter( string filename, string classname ) : base( filename )
        {
            DefaultClass = classname;
            WriteLine("<html>"); 
        }
       
        protected override void Dispose(bool disposing)
        {
            // Close comes here too; a second call finds the stream already gone.
            if (disposing && BaseStream != null)
                WriteLine("</html>");
            base.Dispose(disposing);
        }

        public string DefaultClass
        {
            get { return pDefaultClass; }
            set { pDefaultClass = value; }
        }

        /// <summary>
        /// With DefaultClass "note" this gives ` class="note"` for every tag StartTag and WriteTag
        /// write, the font tag from WriteP included; with null, tags get no class.
        /// </summary>
        private string ClassParam
        {
            get 
            { 
                if (DefaultClass != null)
                {
                    return string.Format(" class=\"{0}\"", DefaultClass);
                }
                
                return "";
            }
        }
        #endregion

        #region Helper Functions
        /// <summary>
        /// Attributes follow the tag name or class directly, so a missing leading space is added:
        /// "width=10" becomes " width=10". Null passes through to mean no attributes.
        /// </summary>
        private string VerifyParams(string parm)
        {
            if( parm == null )
                return null;

            if( !parm.StartsWith(" ") )
                return " "+parm;
            return parm;
        }

        /// <summary>
        /// The attribute already starts with a space; null means no alignment, which the tag
        /// writers treat as no attributes.
        /// </summary>
        private string AlignParam(string align)
        {
            if (align != null)
            {
                return string.Format(" align=\"{0}\"", align);
            }

            return null;
        }

        private string StartFontTag(string fontparams)
        {
            if( fontparams != null )
                return string.Format("<font {0}>", fontparams);

            return null;
        }
        #endregion

        #region Helpers that add entire tags
        /// <summary>
        /// Writes the whole element on one line. Example: tag "h1", parms " align=\"center\"",
        /// content "Title" and DefaultClass "main" give &lt;h1 class="main"
        /// align="center"&gt;Title&lt;/h1&gt;.
        /// </summary>
        public HtmlStreamWriter WriteTag( string tag, string parms, string content )
		{
            parms = VerifyParams(parms);
			 if( parms != null)
                WriteLine("<{0}{1}{2}>{3}</{0}>", tag, ClassParam, parms, content);
            else
                WriteLine("<{0}{1}>{2}</{0}>", tag, ClassParam, content);
            return this;
        }

        /// <summary>
        /// Opens an element only; the caller writes the matching EndTag with the same name.
        /// </summary>
        public HtmlStreamWriter StartTag( string tag, string parms )
		{
            parms = VerifyParams(parms);
            if( parms != null)
                WriteLine("<{0}{1}{2}>", tag, ClassParam, parms);
            else
                WriteLine("<{0}{1}>", tag, ClassParam);
            return this;
        }

        public HtmlStreamWriter EndTag( string tag )
		{
            WriteLine("</{0}>", tag);
            return this;
        }
        #endregion

        #region <body> tag
        public HtmlStreamWriter StartBody( string parms )
        {
            return StartTag("body", parms);
        }
        public HtmlStreamWriter EndBody()
        {
            return EndTag("body");
        }
        #endregion

        #region <h1>, <h2>, <h3> tags
        public HtmlStreamWriter WriteH1( string content, string align )
        {
            return WriteTag("h1", AlignParam(align), content);
        }

        public HtmlStreamWriter WriteH2( string content, string align )
        {
            return WriteTag("h2", AlignParam(align), content);
        }

   		public HtmlStreamWriter WriteH3( string content, string align )
        {
            return WriteTag("h3", AlignParam(align), content);
        }
        #endregion

        #region <p> tag
        public HtmlStreamWriter WriteP( string content, string align )
        {
            return WriteTag( "p", AlignParam(align), content );
        }

        /// <summary>
        /// With font attributes the font element sits inside the paragraph, written as three lines:
        /// the p start tag, a one-line font element around content, then the p end tag.
        /// </summary>
        public HtmlStreamWriter WriteP( string content, string align, string fontparms )
        {
            if( fontparms != null )
            {
                StartTag("p", AlignParam(align));
                WriteTag("font", VerifyParams(fontparms), content);
                EndTag("p");
            }
            else
                WriteP(content,align);

            return this;
        }

        public HtmlStreamWriter StartP( string align )
        {
            return StartTag("p", AlignParam(align));
        }

        public HtmlStreamWriter EndP()
        {
            return EndTag("p");
        }
        #endregion

        #region <head> tag
        /// <summary>
        /// Writes fixed robots, language and UTF-8 meta tags, an optional stylesheet link and the
        /// title; it belongs before StartBody.
        /// </summary>
        public HtmlStreamWriter WriteHead( string title, string stylesheet )
        {
            WriteLine("<head>");
            WriteLine("<meta name=\"robots\" content=\"noindex\">");
            WriteLine("<meta http-equiv=\"Content-Language\" content=\"en-us\">");
            WriteLine("<meta http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\">");

            if( stylesheet != null )
                WriteLine("<link rel=\"stylesheet\" type=\"text/css\" href=\"{0}\">", stylesheet);

            WriteLine("<title>{0}</title>", title);
            WriteLine("</head>");

            return this;
        }
        #endregion

        #region <script> tag
        public HtmlStreamWriter IncludeJavaScript( string version, string filename )
        {
            WriteLine("<script language=\"JavaScript\" src=\"{1}\"></script>", version, filename);

            return this;
        }

        /// <summary>
        /// The script body sits in an HTML comment opened here and closed by EndJavaScript, so the
        /// two calls must be paired.
        /// </summary>
        public HtmlStreamWriter StartJavaScript( string version )
        {
            WriteLine("<script language=\"JavaScript\"> <!--", version);

            return this;
        }

        public HtmlStreamWriter StartJavaScript()
        {
            return StartJavaScript("1.2");
        }

        public HtmlStreamWriter EndJavaScript()
        {
            WriteLine("--> </script>");

            return this;
        }

        /// <summary>
        /// Defines setImg(name, img), which the mouseover buttons call; it must be in the same page
        /// as those buttons.
        /// </summary>
        public HtmlStreamWriter WriteMouseOverScript()
        {
            StartJavaScript("1.1");
        
            WriteLine(" function setImg( name, img ) {");
            WriteLine("  document.images[name].src = img;");
            WriteLine(" }");
         
            EndJavaScript();
            return this;
        }
        #endregion

        #region <img> tag
        public HtmlStreamWriter WriteImg( string url, int width, int height )
        {
            WriteLine("<img src=\"{0}\" width=\"{1}\" height=\"{2}\"></img>",
                url, width, height);

            return this;
        }

        /// <summary>
        /// Each button is a borderless 24 by 24 image with 4 pixels of horizontal space. A tooltip
        /// becomes its alt text, and a null url leaves the image unlinked.
        /// </summary>
        public HtmlStreamWriter WriteButton(string url, string img, string tooltip)
        {
            string imgParms = "border=\"0\" width=\"24\" height=\"24\" hspace=\"4\"";

            if (tooltip != null)
                imgParms = string.Format("alt=\"{0}\" {1}", tooltip, imgParms);

            if (url != null)
                Write("<a href=\"{0}\">",url);
            
            Write("<img src=\"{0}\" {1}></img>",img, imgParms);
            
            if( url != null )
                Write("</a>");
            WriteLine();

            return this;
        }

        /// <summary>
        /// setImg finds the image by its name attribute: hovering swaps in mouseover and leaving
        /// restores img. A null url throws ApplicationException.
        /// </summary>
        public HtmlStreamWriter WriteButton(string url, string name, string img, string mouseover, string tooltip)
        {
            string imgParms = "border=\"0\" width=\"24\" height=\"24\" hspace=\"4\"";
            if (tooltip != null)
                imgParms = string.Format("alt=\"{0}\" {1}", tooltip, imgParms);
            
            if( url == null )
                throw new ApplicationException("URL must be provided for mouseover button.");

            Write("<a href=\"{0}\" onMouseOver=\"setImg('{1}','{3}')\" onMouseOut=\"setImg('{1}','{2}')\">",
                url, name, img, mouseover);
            Write("<img src=\"{0}\" name=\"{1}\" {2}></img>",img, name, imgParms);
            Write("</a>");
            WriteLine();

            return this;
        }

        /// <summary>
        /// imgVar and mouseoverVar are placed in the handlers unquoted, so they are JavaScript
        /// expressions evaluated in the page; img is still a literal source for the first image.
        /// </summary>
        public HtmlStreamWriter WriteButtonVars(string url, string name, string img, string imgVar, string mouseoverVar, string tooltip)
        {
            string imgParms = "border=\"0\" width=\"24\" height=\"24\" hspace=\"4\"";
            if (tooltip != null)
                imgParms = string.Format("alt=\"{0}\" {1}", tooltip, imgParms);
            
            Write("<a href=\"{0}\" onMouseOver=\"setImg('{1}',{3})\" onMouseOut=\"setImg('{1}',{2})\">",
                url, name, imgVar, mouseoverVar);
            Write("<img src=\"{0}\" name=\"{1}\" {2}></img>",img, name, imgParms);
            Write("</a>");
            WriteLine();

            return this;
        }
        #endregion

        #region Private member variables
        string pDefaultClass = null;
		#endregion
	}
}
