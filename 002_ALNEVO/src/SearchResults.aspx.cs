/*
 * Exports the ids saved in the session under SavedSearchResultIds as a downloadable CSV file.
 * Page_Init sets headers that name the file and ask clients not to cache it. Page_Load writes a
 * header line, then loads each entry with ItemLogic.GetItem and writes seven quoted fields through
 * WriteCsv and WriteLastCsv.
 */
using System;
using System.Collections.Generic;
using Model;
using Logic;
using static Model.Enums;

namespace ALNEVO
{
	public class SearchResults : System.Web.UI.Page
	{
		protected void Page_Init(object sender, EventArgs e)
		{
			Response.AddHeader("Content-Disposition", "attachment; filename=\"LisSearchResults.csv\"");
			Response.AddHeader("Pragma", "no-cache");
			Response.AddHeader("Expires", "0");
		}

		protected void Page_Load(object sender, EventArgs e)
		{
			ConfigurationValues configurationValues = ConfigLogic.GetConfigurationValues(false);
			List<int> ids = (List<int>)Session["SavedSearchResultIds"];

			Response.Write("Id,Title,Popularity,Ref,Modified by, Last changed, Review date" + Environment.NewLine);

			foreach (int id in ids)
			{
				LisEntry entry = ItemLogic.GetItem(id, configurationValues);
				string popularityText;
				// Popularity values 1 to 3 map to names; any other value is shown as Normal, the
				// same as 2.
				switch (entry.ItemPopularity)
				{
					case 1:
						popularityText = "Popular";
						break;
					case 2:
						popularityText = "Normal";
						break;
					case 3:
						popularityText = "Obscure";
						break;
					default:
						popularityText = "Normal";
						break;
				}

				WriteCsv(entry.ItemId.ToString());
				WriteCsv(entry.ItemTitle);
				WriteCsv(popularityText);
				WriteCsv(entry.ItemRef);
				WriteCsv(entry.ModifiedBy);
				// Dates use the day without a leading zero, the full month name and a four-digit
				// year.
				WriteCsv(String.Format("{0:d MMMM yyyy}", entry.WhenLastChanged));
				WriteLastCsv(String.Format("{0:d MMMM yyyy}", entry.ReviewDate));
			}
		}

		private string CsvEscape(string text)
		{
			// Wraps the text in quotes and doubles any embedded quote, so He said "hi" becomes "He
			// said ""hi""". This keeps commas and line breaks inside a single field.
			return "\"" + text.Replace("\"", "\"\"") + "\"";
		}

		private void WriteCsv(string text)
		{
			Response.Write(CsvEscape(text) + ",");
		}

		private void WriteLastCsv(string text)
		{
			Response.Write(CsvEscape(text) + Environment.NewLine);
		}
	}
}
