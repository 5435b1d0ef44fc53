/*
 * Wraps text to a pixel width and pads each wrapped line with hair spaces so that both edges line
 * up. Lines that already fit and the last line of each paragraph stay ragged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Design_Assistant
{
	public static class Justifier
	{
		public static string JustifyParagraph(string text, System.Drawing.Font font, int ControlWidth)
		{
			string result = string.Empty;

			List<string> lines = new List<string>();
			lines.AddRange(text.Split(new[] { "\r\n" }, StringSplitOptions.None).ToList());

			foreach (string line in lines)
			{
				string tempLine = string.Empty;
				if (TextRenderer.MeasureText(line, font).Width > ControlWidth)
				{
					var wordList = line.Split(' ');
					tempLine = wordList[0] + " ";
					for (int i = 1; i < wordList.Length; i++)
					{
						// When the next word would overflow, the gathered line is justified and
						// emitted, and i-- retries that word on an empty line. The Length check
						// then lets a single word wider than the control stand alone.
						if (tempLine.Length > 0 && TextRenderer.MeasureText(tempLine + wordList[i] + " ", font).Width > ControlWidth)
						{
							result += Justify(tempLine.TrimEnd(), font, ControlWidth) + "\r\n";

							tempLine = string.Empty;
							i--;
						}
						else
						{
							tempLine += wordList[i] + " ";
						}
					}
					// The remainder is the paragraph's last line and is left unjustified.
					if (tempLine.Length > 0)
					{
						result += tempLine + "\r\n";
					}
				}
				else
				{
					result += line + "\r\n";
				}
			}
			return result.TrimEnd(new char[] { '\r', '\n' });
		}

		private static string Justify(string text, System.Drawing.Font font, int width)
		{
			var SpaceChar = '\u200A';
			List<string> WordsList = text.Split(' ').ToList();
			if (WordsList.Capacity < 2)
			{
				return text;
			}
			int GapCount = WordsList.Capacity - 1;
			int TotalWordWidth = TextRenderer.MeasureText(text.Replace(" ", ""), font).Width;
			// At least one pixel: a text renderer that leaves trailing white space out of the measure
			// (Mono's) gives the hair space no width.
			int SpaceCharWidth = Math.Max(1, TextRenderer.MeasureText(WordsList[0] + SpaceChar, font).Width - TextRenderer.MeasureText(WordsList[0], font).Width);
			// Example: width 300, words 241 px, two gaps, hair space 2 px. AverageSpace = 59/2/2 =
			// 14, AdjustSpace = 300 - 297 = 3, so the first two words get one extra hair space
			// each.
			int AverageSpace = (width - TotalWordWidth) / GapCount / SpaceCharWidth;
			float AdjustSpace = width - (TotalWordWidth + (AverageSpace * GapCount * SpaceCharWidth));
			return new Func<string>(() =>
			{
				string spaceGap = "";
				string justifiedText = "";

				for (int i = 0; i < AverageSpace; i++)
					spaceGap += SpaceChar;
				foreach (string word in WordsList)
				{
					justifiedText += word + spaceGap;
					if (AdjustSpace > 0)
					{
						justifiedText += SpaceChar;
						AdjustSpace -= SpaceCharWidth;
					}
				}
				// TrimEnd drops the gap after the last word, because a hair space counts as white
				// space.
				return justifiedText.TrimEnd();
			})();
		}
	}
}
