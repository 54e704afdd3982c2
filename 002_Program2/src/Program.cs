/*
 * Asks on the console for a file path, writes it to p.txt and then starts Program1.exe. Main runs
 * InitModule, InitVariables and Run in that order, then finalizes the runtime module. Run relies
 * on pathFile having been set up by InitVariables.
 */
using System.Numerics;
using Debug = PABCSystem.Debug;


namespace Program2
{
	public class Program
	{
		public static string filePath;
		public static PABCSystem.Text pathFile;
		public static object[] reserved1;
		public static object[] reserved2;
		public static object[] reserved3;
		public static object[] reserved4;
		/// <summary>
		/// Guards InitModule so the locale entries are added only once.
		/// </summary>
		public static bool initialized;
		public static void Main()
		{
			InitModule();
			InitVariables();
			Run();
			PABCSystem_implementation______.PABCSystem_implementation______.__FinalizeModule__();
		}
		public static void Run()
		{
			PABCSystem.PABCSystem.Writeln("Введите путь к файлу. Например: Castles.bmp.");
			PABCSystem.PABCSystem.Read(ref filePath);
			PABCSystem.PABCSystem.Readln();
			PABCSystem.PABCSystem.Assign(pathFile, "p.txt");
			// Rewrite creates or empties p.txt, so it holds only the latest path.
			PABCSystem.PABCSystem.Rewrite(pathFile);
			PABCSystem.PABCSystem.Write(pathFile, filePath);
			PABCSystem.PABCSystem.Close(pathFile);
			// Close comes before Exec, so p.txt is complete when Program1.exe starts.
			PABCSystem.PABCSystem.Exec("Program1.exe");
		}
		public static void InitModule()
		{
			if (!initialized)
			{
				initialized = true;
				PABCSystem.PABCSystem.IsConsoleApplication = true;
				PABCSystem.PABCSystem.__CONFIG__.Add("locale", "ru");
				PABCSystem.PABCSystem.__CONFIG__.Add("full_locale", "ru-RU");
				PABCSystem_implementation______.PABCSystem_implementation______.__InitModule__();
				PABCExtensions_implementation______.PABCExtensions_implementation______.__InitModule__();
			}
		}
		public static void InitVariables()
		{
			filePath = "";
			PABCSystem.PABCSystem.TextFileInit(ref pathFile);
		}
	}
}
