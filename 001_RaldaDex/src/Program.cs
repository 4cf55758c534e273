/*
 * Turns on visual styles, chooses the resource manager for UI text, and then runs the Main form
 * until it closes.
 */
using System;
using System.Windows.Forms;
namespace RaldaDex
{
	static class Program
	{
		public static string Version = "1.0.9";

		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			
			SetLanguage();
			
			Application.Run(new Main());
		}
		/// <summary> 設定語系 </summary>
		static void SetLanguage()
		{
			// Every culture, whether zh-TW or any other, gets the TChinese resources.
			string str = Application.CurrentCulture.Name;
			switch(str){
				case "zh-TW":
					LanguageMgr.ResourceMgr = TChinese.ResourceManager;
					break;
				default:
					LanguageMgr.ResourceMgr = TChinese.ResourceManager;
					break;
			}
			
		}
		
	}
}
