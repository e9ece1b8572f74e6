/*
 * Maps a project type to a folder token and uses it to build the default package path under the
 * application's base directory.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace BrireNor.Helpers.FileTranfer
{
	public class SourceHelper : ISourceHelper
	{
		public static string GetSourceType(GlobalConsts.eProjectType projectType)
		{
			var sourceType = string.Empty;
			switch (projectType)
			{
				case GlobalConsts.eProjectType._1K:
					{
						sourceType = "\\SWU_1k";
						break;
					}
				case GlobalConsts.eProjectType._2K:
					{
						sourceType = "\\SWU_2k";
						break;
					}
				// All five of these project types share the same 5k token.
				case GlobalConsts.eProjectType._5K:
				case GlobalConsts.eProjectType._7k:
				case GlobalConsts.eProjectType._5k_1k:
				case GlobalConsts.eProjectType._5k_2k:
				case GlobalConsts.eProjectType._5kAxc7k:
					{
						sourceType = "\\SWU_5k";
						break;
					}
				case GlobalConsts.eProjectType.Gs_600:
					{
						sourceType = "\\SWU_gs";
						break;
					}
				case GlobalConsts.eProjectType.S40_sway_620:
					{
						sourceType = "\\SWU_6k";
						break;
					}
				// Unsupported types are logged, and the method still returns the empty string.
				default:
					ErrorLogger.addToLog("ERROR::GetSourceType - Not supported Project type was passed " + projectType, string.Empty, LogLevel.Error);
					break;
			}
			return sourceType;
		}

		string ISourceHelper.GetDefaultPackagePath(GlobalConsts.eProjectType projectType)
		{
			// For _1K with base directory C:\App\, this gives C:\App\\SWU\\SWU_1k.swu, because the
			// token already starts with a backslash.
			return string.Format(@"{0}\SWU\{1}.swu", AppDomain.CurrentDomain.BaseDirectory, GetSourceType(projectType));
		}
	}
}
