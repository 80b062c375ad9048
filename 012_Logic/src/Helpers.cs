using System;
using System.Collections.Generic;
using System.Text;

using Model;

namespace Logic
{
    public static class Helpers
    {
        /// <summary>
        /// Produces the text stored for keyword search: markup removed, then words lower-cased,
        /// stripped of punctuation and stop words, merged, sorted and joined by single spaces.
        /// </summary>
        public static String GetSearchTextFromItemText(String itemText, ConfigurationValues config)
        {
            StringBuilder strippedItemText = new StringBuilder();
            bool inTag = false;
            for (int i = 0; i < itemText.Length; i++)
            {
                string currentChar = itemText.Substring(i, 1);
                if (currentChar == "<")
                {
                    inTag = true;
                }
                else if (currentChar == ">")
                {
                    // A space at each tag end keeps the words on either side apart, so
                    // "one<br>two" gives "one two". Text after a '<' with no closing '>' is
                    // dropped.
                    inTag = false;
                    strippedItemText.Append(" ");
                }
                else if (!inTag)
                {
                    strippedItemText.Append(currentChar);
                }
            }
            String itemTextWithoutHideTags = SearchLogic.RemoveHideTags(strippedItemText.ToString());
            List<String> searchWordList = Helpers.ParseTermsFromString(itemTextWithoutHideTags, ' ', config);
            return Helpers.GetSeparatedList(searchWordList, " ");
        }

        /// <summary>
        /// Replaces only one case-insensitive occurrence, trying the start, then the end, then the
        /// first inner match. For example, (" The ", " the ", " ") gives " ".
        /// </summary>
        public static String ReplaceAnyCase(String text2Search, String text2BeReplaced, String text2Replace)
        {
            if (text2Search.ToLower().StartsWith(text2BeReplaced.ToLower()))
            {
                return text2Replace + text2Search.Substring(text2BeReplaced.Length);
            }

            if (text2Search.ToLower().EndsWith(text2BeReplaced.ToLower()))
            {
                return text2Search.Substring(0, text2Search.Length - text2BeReplaced.Length) + text2Replace;
            }

            int replacePoint = text2Search.ToLower().IndexOf(text2BeReplaced.ToLower());
            if (replacePoint < 0)
            {
                return text2Search;
            }

            return text2Search.Substring(0, replacePoint) + text2Replace + text2Search.Substring(replacePoint + text2BeReplaced.Length);
        }

        /// <summary>
        /// Lower-cases each word. An empty list gives an empty string.
        /// </summary>
        public static String GetSeparatedList(List<String> list, String separator)
        {
            bool firstWord = true;
            StringBuilder newList = new StringBuilder();
            foreach (String word in list)
            {
                if (firstWord)
                {
                    newList.Append(word.ToLower());
                    firstWord = false;
                }
                else
                {
                    newList.Append(separator + word.ToLower());
                }
            }
            return newList.ToString();
        }

        /// <summary>
        /// Results are lower case, longer than one character, and sorted. A word that starts with a
        /// kept word replaces it, and a prefix of a kept word is dropped, so "help helping he"
        /// gives "helping". Duplicates collapse the same way.
        /// </summary>
        public static List<String> ParseTermsFromString(String searchTerms, char separator, ConfigurationValues config)
        {
            List<String> searchWords = new List<String>();
            // Only ASCII letters and digits survive, so "naïve" splits into "na" and "ve".
            string[] allSearchWords = RemovePunctuation(searchTerms.ToLower(), separator.ToString()).Split(new char[] { separator }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < allSearchWords.Length; i++)
            {
                // Each entry here is a single word, so a stop word becomes empty and the length
                // test below discards it.
                allSearchWords[i] = RemoveStopListWords(allSearchWords[i], config);
            }
            foreach (string nextWord in allSearchWords)
            {
                string searchWord = nextWord;
                if (searchWord.Length > 1)
                {
                    Boolean skipWord = false;
                    for (int i = 0; i < searchWords.Count; i++)
                    {
                        if (searchWord.ToLower().StartsWith(searchWords[i].ToLower()))
                        {
                            searchWords[i] = searchWord;
                            skipWord = true;
                        }
                        else if (searchWords[i].ToLower().StartsWith(searchWord.ToLower()))
                        {
                            skipWord = true;
                        }
                    }
                    if (!skipWord)
                    {
                        searchWords.Add(searchWord);
                    }
                }
            }
            searchWords.Sort();
            return searchWords;
        }

        public static String RemovePunctuation(String text, String separator)
        {
            StringBuilder result = new StringBuilder();
            for (int i = 0; i < text.Length; i++)
            {
                string letter = text.Substring(i, 1);
                if (letter == separator || Helpers.IsAlphanumeric(letter.ToCharArray()[0]))
                {
                    result.Append(letter);
                }
                else
                {
                    result.Append(" ");
                }
            }
            return result.ToString();
        }

        /// <summary>
        /// Trims the word of any leading or trailing spaces, and removes any sequences of two spaces
        /// </summary>
        public static String RemoveSpuriousSpaces(String word)
        {
            word = word.Trim();
            // This has to loop because a single Replace pass turns three spaces into two.
            while (word.Contains("  "))
            {
                word = word.Replace("  ", " ");
            }
            return word;
        }

        /// <summary>
        /// Removes any of the configured stop list words from the text provided.
        /// </summary>
        public static String RemoveStopListWords(String text, ConfigurationValues config)
        {
            // The padding lets stop words match as whole words at the start and end of the text.
            text = " " + text + " ";
            foreach (String stopListWord in config.StopList)
            {
                text = Helpers.ReplaceAnyCase(text, " " + stopListWord + " ", " ");
            }

            return Helpers.RemoveSpuriousSpaces(text);
        }

        /// <summary>
        /// Prepares the text for use inside a javascript tag by putting escape characters
        /// in front of characters such as single quotes
        /// </summary>
        public static String JsEscape(String text)
        {
            // Backslashes are doubled first, so the ones added before quotes are not doubled
            // again.
            return text.Replace("\\", "\\\\").Replace("'", "\\'");
        }

        /// <summary>
        /// Determines whether the character is one of the simple alphanumeric characters
        /// </summary>
        /// <returns>
        /// True if the character is A-Z (case insensitive) or 0-9.
        /// False on any other character
        /// </returns>
        public static Boolean IsAlphanumeric(char character)
        {
            return ((character >= 'A' && character <= 'Z') || (character >= 'a' && character <= 'z') || (character >= '0' && character <= '9'));
        }

        /// <summary>
        /// Determines whether the character is one of the simple numeric characters
        /// </summary>
        /// <returns>
        /// True if the character is 0-9.
        /// False on any other character
        /// </returns>
        public static Boolean IsNumeric(char character)
        {
            return (character >= '0' && character <= '9');
        }

        /// <summary>
        /// Compares two lists of search terms, and determines whether the two lists contain the same terms
        /// </summary>
        public static Boolean AreSearchTermsTheSame(String searchTermsText1, String searchTermsText2)
        {
            // The comparison ignores order but not case or repeats: "a b" equals "b a", while "a a
            // b" differs from "a b b".
            char[] separators = { ' ' };
            string[] searchTerms1 = searchTermsText1.Split(separators, StringSplitOptions.RemoveEmptyEntries);
            string[] searchTerms2 = searchTermsText2.Split(separators, StringSplitOptions.RemoveEmptyEntries);

            if (searchTerms1.Length != searchTerms2.Length)
            {
                return false;
            }

            Array.Sort(searchTerms1);
            Array.Sort(searchTerms2);
            for (int i = 0; i < searchTerms1.Length; i++)
            {
                if (searchTerms1[i] != searchTerms2[i])
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Adds the word to the word list.
        /// If the word list already contains a version of the word which contains the new word, the new word is not added.
        /// If the word list already contains a version of the word which is shorter than the new word, the old word is replaced.
        /// </summary>
        public static void MergeWordIntoWordList(List<String> words, String word)
        {
            // Uses Contains rather than a prefix test, so "elp" is not added beside "helping".
            // Only the first overlapping entry is checked or replaced.
            for (int wordNumber = 0; wordNumber < words.Count; wordNumber++)
            {
                String existingWord = words[wordNumber];
                if (existingWord == word || existingWord.Contains(word))
                {
                    return;
                }
                if (word.Contains(existingWord))
                {
                    words[wordNumber] = word;
                    return;
                }
            }

            words.Add(word);
        }
    }
}
