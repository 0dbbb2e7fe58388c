/*
 * Compiles a block of Visual Basic statements into an in-memory assembly and runs it through
 * reflection, and builds XML replies from collected results. SysScript makes a ServerScript
 * compiler set up for VB with a fixed list of referenced assemblies. The caller sets SourceCode
 * and calls Running. Running wraps the text in a module and a Sub, recompiles only when needed,
 * and calls the compiled ExecScript with a service object and two object arrays. SysBaseAjax is
 * separate from this path: it gathers a success flag, an error message and name/value pairs, then
 * turns them into one XML string.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.CodeDom.Compiler;
using System.Reflection;
using System.Text;
using System.Xml;
//
//说明：服务器端脚本模块。使框架支持服务器端脚本，动态、实时显示一些数据内容（比如EDI制单）。
//
namespace Fennoza.SysScript {
	/// <summary>
	/// Holds one reply: a status flag, an error text and an ordered list of name/value pairs,
	/// written out by MakeRetXML.
	/// </summary>
	public class SysBaseAjax {
		private int      lParaCount;
		/// <summary>
		/// Pairs are stored flat, with the name at index 2k and the value at 2k+1, and lParaCount
		/// counts pairs. The starting 20 slots hold 10 pairs.
		/// </summary>
		private string[] ArrPara;
		private bool     bResult = true;
		private string   strErrorMsg = "";

		public SysBaseAjax() {
			ArrPara = new string[20];
		}
		public string ErrorMessage {
			get { 
				return strErrorMsg; 
			}
			set {
				strErrorMsg = value; 
			}
		}
		public bool IsOK {
			get {
				return bResult;
			}
			set {
				bResult = value;
			}
		}
		public void AddRetPara(string strParaName,string strParaValue) {
			// Doubles the array before the value slot would reach the last index. For example, at
			// lParaCount 9 the test is 19 >= 20, which is false, so no resize. At lParaCount 10 it
			// is 21 >= 20, so the array grows to 40 before slots 20 and 21 are written. Names are
			// not checked for duplicates, so a repeated name becomes a repeated element.
			if (lParaCount*2+1 >= ArrPara.Length) {
				Array.Resize(ref ArrPara, ArrPara.Length*2);
			}
			ArrPara[lParaCount*2]   = strParaName;
			ArrPara[lParaCount*2+1] = strParaValue;
			lParaCount ++;
		}
		/// <summary>
		/// Builds for example
		/// &lt;XMLMethodRet&gt;&lt;Result&gt;1&lt;/Result&gt;&lt;ErrMsg&gt;&lt;/ErrMsg&gt;&lt;Name&gt;Value&lt;/Name&gt;&lt;/XMLMethodRet&gt;.
		/// Result and ErrMsg always come first, then the pairs in the order they were added. Each
		/// pair name becomes an element name, so it must be a valid XML name or CreateElement
		/// throws.
		/// </summary>
		public string MakeRetXML() {
			XmlDocument oXML11 = new System.Xml.XmlDocument();
			XmlElement  oRoot  = oXML11.CreateElement("XMLMethodRet");
			if (bResult) {
				this.AddOneElem(oXML11,oRoot,"Result","1");
			} else {
				this.AddOneElem(oXML11,oRoot,"Result","0");
			}
			this.AddOneElem(oXML11,oRoot,"ErrMsg",strErrorMsg);
			for (int i=0;i<lParaCount;i++) {
				this.AddOneElem(oXML11,oRoot,ArrPara[i*2],ArrPara[i*2+1]);
			}
			oXML11.AppendChild(oRoot);
			return oXML11.OuterXml;
		}
		private void AddOneElem(XmlDocument oXML,XmlElement oRoot,string strElemName,string strValue) {
			XmlElement oElem = oXML.CreateElement(strElemName);
			// InnerText escapes characters such as < and &, so values are stored as text and not
			// parsed as markup.
			oElem.InnerText = strValue;
			oRoot.AppendChild(oElem);
		}
	}
    /// <summary>
    /// 服务器端脚本类
    /// </summary>
    public class SysScript {
        #region Variables declaration.
        /// <summary>
        /// Keeps the compiler settings and the last compiled assembly, which are reused by every
        /// Running call on this instance.
        /// </summary>
        private ServerScript  oScript;
        private string strSourceCode = ""; //脚本源代码
        /// <summary>
        /// When true, the application base's bin folder is put in front of the non-system assembly
        /// names. When false they are passed as bare file names.
        /// </summary>
        private bool   bIsWeb        = true;
        #endregion
        #region public method declaration.
        /// <summary>
        /// 构造函数
        /// </summary>
		/// <param name="IsWeb">该变量说明脚本的执行环境，如果为true，该变量将用于定位引用的系统模块的路径</param>
        public SysScript(bool IsWeb) {
			bIsWeb = IsWeb;
            InitScript();
		}
        /// <summary>
        /// 源代码属性
        /// </summary>
        public string SourceCode {
            get { return this.strSourceCode;}
            set { this.strSourceCode = value;}
        }
        /// <summary>
        /// 初始化服务器端脚本
        /// </summary>
        public void InitScript() {
            try {
                // Uses the VB compiler in debug mode, and the output assembly is named
                // FennozaServerScript. The module name used later in Running must match the Module
                // line written by PrcSourceCode, not this name.
                oScript = new ServerScript("vb",true,"FennozaServerScript");
                // 引用的程序集
                // System, System.Data, System.Xml
                this.oScript.AddReference("System.dll");
                this.oScript.AddReference("System.Data.dll");
                this.oScript.AddReference("System.Xml.dll");
                string strPath = "";
                if (bIsWeb) {
                    // ApplicationBase plus "bin\\", for example C:\site\ followed by bin\.
                    strPath = AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString()+"bin\\";
                }
                this.oScript.AddReference(strPath+"Fennoza.AWSysScript.dll");
                this.oScript.AddReference(strPath+"CalvoBex.dll");
                this.oScript.AddReference(strPath+"adodb.dll");
                this.oScript.AddReference(strPath+"AWSvcMain.dll");
                this.oScript.AddReference(strPath+"AWWMSMain.dll");
                this.oScript.AddReference(strPath+"AWTruckMain.dll");
                this.oScript.AddReference(strPath+"AWB2C.dll");
                this.oScript.AddReference(strPath+"AWConManage.dll");
                this.oScript.AddReference(strPath+"RenveTor.dll");    
                this.oScript.AddReference(strPath+"AlraVio.dll"); 
                this.oScript.AddReference(strPath+"AWSysPrevlige.dll"); 
            } catch(Exception) {
            } 
        }
        /// <summary>
        /// 编译脚本
        /// </summary>
        public bool Compile() {
            // Compiles the wrapped text. On failure it throws an exception with a timestamp and
            // the compiler messages instead of returning false, so callers only ever see true.
            oScript.SourceText = this.PrcSourceCode(strSourceCode);
            if (oScript.Compile())
                return true;
            else {
                string strMsg = "[" +  DateTime.Now.ToString() + "] Compile failed.\n";
                strMsg +=  oScript.CompilerInfo;
                throw new Exception(strMsg);
            } 
        }
        /// <summary>
		/// 執行腳本
		/// </summary>
		public bool Running(object oSvc,object[] oArrAppPara,object[] oArrRetPara) {
			object[] oArgs = new object[] {oSvc,oArrAppPara,oArrRetPara};
			try {
				// Recompiles when nothing is compiled yet or when the wrapped current SourceCode
				// differs from the text last compiled, so a changed SourceCode takes effect on the
				// next run. A reference added after compiling does not by itself cause a
				// recompile.
				if (!oScript.IsCompiled || oScript.SourceText != this.PrcSourceCode(strSourceCode))
					Compile();
				// The arguments are passed in the order of the generated Sub's parameters:
				// service, input array, return array. The arrays are reference objects, so
				// anything the script writes into oRetPara is visible to the caller after the
				// call.
				oScript.Invoke("FennozaServerScript","ExecScript",oArgs);
				return true;
			} catch(Exception oEx) {
				// Every failure, compile errors included, is rethrown as a plain Exception that
				// carries the full text of the original. The original exception type is lost.
				string strInfo = oEx.ToString()+"\n";
				throw new Exception(strInfo);
			}
		}
		/// <summary>
		/// 装载附加程序集
		/// </summary>
		public void AddReference(string strRefName) {
			oScript.AddReference(strRefName);
		}
        #endregion
        #region private methods
        /// <summary>
        /// Wraps the script body as the statements of Public Sub ExecScript inside Module
        /// FennozaServerScript. For example, the body "oRetPara(0) = 1" becomes six lines ending
        /// with End Sub and End Module. The file-level Option Strict Off overrides the
        /// /optionstrict+ compiler switch for this source.
        /// </summary>
        private string PrcSourceCode(string strMySource) {
            
            string strMyTxt = "Option Strict Off\n";
            strMyTxt += "Module FennozaServerScript\n";
            strMyTxt += "Public Sub ExecScript(ByVal G_objService As CalvoBex.SysServer, ByVal oArrPara() As Object, ByVal oRetPara() As Object)\n";
            strMySource = strMyTxt + strMySource + "\n";
            strMyTxt = "End Sub\n";
            strMyTxt += "End Module\n";
            strMySource += strMyTxt;
            return strMySource;
        }
        #endregion
    }
    /// <summary>
    /// 服务器端脚本类
    /// </summary>
    internal class ServerScript {
        #region Variables declaration.
        private CodeDomProvider   theProvider;
        private CompilerParameters theParameters;
        private CompilerResults   theCompilerResults;
        private Assembly          theCompiledAssembly;
        private bool              isCompiled = false;
        private string            theSourceText  = "";
        private string            theCompilerInfo = "";
        #endregion
        #region 构造/析构
        public ServerScript(string strLanguage,bool debugMode,string strAssemblyFileName) {
            this.createCompiler(strLanguage,debugMode,strAssemblyFileName);
        }
        #endregion
        #region 初始化脚本运行环境
        /// <summary>
        /// Builds the options as one growing string of switches. Although OutputAssembly points to
        /// a temp file name, GenerateInMemory is set. Debug mode adds the DEBUG define, full debug
        /// info and disables optimization.
        /// </summary>
        private void createCompiler(string strLanguage,bool debugMode,string strAssemblyFileName) {
            this.theParameters = new CompilerParameters();

            // 指定生成的程序集的名字
            theParameters.OutputAssembly = Path.Combine(Path.GetTempPath(),strAssemblyFileName+".dll");

            // 为了方便引用,总是生成DLL
            theParameters.GenerateExecutable = false;

            // 总是在缺省内存中生成程序集
            theParameters.GenerateInMemory = true;

            if (debugMode) {
                // 开启调试编译选项
                theParameters.IncludeDebugInformation = true;
                theParameters.CompilerOptions += "/define:TRACE=1 /define:DEBUG=1 ";
            } else {
                // 关闭调试编译选项
                theParameters.IncludeDebugInformation = false;
                theParameters.CompilerOptions += "/define:TRACE=1 ";
            }

            // 自动添加System、System.Data和System.Xml为引用文件
            this.AddReference("System.dll");
            this.AddReference("System.Data.dll");
            this.AddReference("System.Xml.dll");

            // The language name is matched case-insensitively, so "VB", "vb" and "VisualBasic" all
            // choose the VB compiler. Any other name throws, and the provider stays unset.
            strLanguage = strLanguage.ToLower();
            if (("visualbasic" == strLanguage) || ("vb" == strLanguage)) {
                // 初始化VB.NET 编译器
                theProvider = new Microsoft.VisualBasic.VBCodeProvider();
                if (debugMode)
                    theParameters.CompilerOptions += "/debug:full /optimize- /optionexplicit+ /optionstrict+ /optioncompare:text /imports:Microsoft.VisualBasic,System,System.Collections,System.Diagnostics ";
                else
                    theParameters.CompilerOptions += "/optimize /optionexplicit+ /optionstrict+ /optioncompare:text /imports:Microsoft.VisualBasic,System,System.Collections,System.Diagnostics ";
                // 自动添加Microsoft.VisualBasic的引用
                this.AddReference("Microsoft.VisualBasic.dll");
            } else if(("jscript" == strLanguage) || ("js" == strLanguage)) {
                // 初始化Jscript.Net 编译器
                theProvider = new Microsoft.JScript.JScriptCodeProvider();

                // 自动添加Microsoft.JScript.dll的引用
                this.AddReference("Microsoft.JScript.dll");
            } else if (("csharp" == strLanguage) || ("cs" == strLanguage) || ("c#" == strLanguage)) {
                // 初始化C#.NET 编译器
                theProvider = new Microsoft.CSharp.CSharpCodeProvider();
                if (!debugMode)
                    theParameters.CompilerOptions += "/optimize ";
            } else {
                throw new Exception("指定的脚本语言不被支持。");
            }
        }
        /// <summary>
        /// 为编译器增加引用
        /// </summary>
        /// <param name="__strAssemblyName">程序集名字</param>
        public void AddReference(string __strAssemblyName) {
            // Names are added as given, without checking for duplicates.
            theParameters.ReferencedAssemblies.Add(__strAssemblyName);
        }
        #endregion
        /// <summary>
        /// 编译脚本
        /// </summary>
        /// <returns>编译成功返回true，否则false。</returns>
        public bool Compile() {
            // State is cleared first, so a failed compile leaves IsCompiled false and no assembly,
            // even if an earlier compile succeeded.
            theCompilerInfo = "";
            isCompiled = false;
            theCompiledAssembly = null;

            // A native return value of 0 means the compiler succeeded, and only then is
            // CompiledAssembly read.
            theCompilerResults = theProvider.CreateCompiler().CompileAssemblyFromSource(theParameters,SourceText);
            if (0 == theCompilerResults.NativeCompilerReturnValue) {
                isCompiled = true;
                theCompiledAssembly = theCompilerResults.CompiledAssembly;
            }

            StringBuilder sb = new StringBuilder();
            // The Errors collection also holds warnings, so CompilerInfo can be non-empty after a
            // successful compile.
            foreach (CompilerError error in theCompilerResults.Errors) {
                sb.Append(error.ToString());
                sb.Append("\r\n");
            }
            theCompilerInfo = sb.ToString();

            return isCompiled;
        }
        /// <summary>
        /// 脚本是否编译成功
        /// </summary>
        public bool IsCompiled {
            get { return isCompiled; }
        }
        /// <summary>
        /// 编译器信息
        /// </summary>
        public string CompilerInfo {
            get { return theCompilerInfo; }
        }
        /// <summary>
        /// 编译错误集合
        /// </summary>
        public CompilerErrorCollection CompilerErrors {
            // Reads the last compile's results, so it can only be used after Compile has run at
            // least once.
            get { return theCompilerResults.Errors; }
        }
        /// <summary>
        /// 动态装载一个静态方法执行
        /// </summary>
        /// <param name="__strModule">模块(类)名称</param>
        /// <param name="__strMethod">要执行的方法名</param>
        /// <param name="__Arguments">参数，形式为对象数组</param>
        public object Invoke(string __strModule, string __strMethod, Object[] __Arguments) {
            if ((false == IsCompiled) || (null == theCompiledAssembly)) {
                throw new Exception("脚本还没有成功编译");
            }

            Type typeMain = theCompiledAssembly.GetType(__strModule);
            if (null == typeMain) {
                throw new Exception(string.Format("指定的类或模块 ({0}) 未定义。", __strModule));
            }

            // Looks up public methods by name only. A VB Module compiles to a type with static
            // members, so ExecScript is found as a static method.
            MethodInfo miMain = typeMain.GetMethod(__strMethod);
            if (null == miMain) {
                throw new Exception(string.Format("指定的方法 ({0}::{1}) 未定义。", __strModule, __strMethod));
            }

            try {
                // A null target is passed because the method is static. Exceptions thrown inside
                // the script reach the caller wrapped in TargetInvocationException. These are
                // traced and rethrown unchanged, and only a wrong argument count is turned into a
                // new message.
                return miMain.Invoke(null, __Arguments);
            } catch(TargetParameterCountException) {
                throw new Exception(string.Format("指定的方法 ({0}:{1}) 参数错误。", __strModule, __strMethod));
            } catch(Exception ex) {
                Trace.WriteLine(string.Format("执行({0}:{1})错误: {2}", __strModule, __strMethod, ex.ToString()));
                throw;
            }
        }
        /// <summary>
        /// 源代码
        /// </summary>
        public string SourceText {
            get { return theSourceText; }
            // Any assignment, even of identical text, clears the compiled flag, which forces
            // Running to compile again.
            set { theSourceText = value; isCompiled = false; }
        }
        /// <summary>
        /// 编译选项
        /// </summary>
        public string CompilerOptions {
            get { return theParameters.CompilerOptions; }
            set { theParameters.CompilerOptions = value; }
        }
        /// <summary>
        /// 获取类型集合
        /// </summary>
        public Type[] GetTypes() {
            // Uses the same guard as Invoke: an assembly is only given out after a successful
            // compile.
            if ((false == IsCompiled) || (null == theCompiledAssembly)) {
                throw new Exception("脚本还没有成功编译");
            }

            return theCompiledAssembly.GetTypes();
        }
        /// <summary>
        /// 获取程序集
        /// </summary>
        public Assembly GetAssembly() {
            if ((false == IsCompiled) || (null == theCompiledAssembly)) {
                throw new Exception("脚本还没有成功编译");
            }

            return theCompiledAssembly;
        }
    }
}
