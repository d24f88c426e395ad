/*
 * Encrypts and decrypts strings with TripleDES in ECB mode with PKCS7 padding, using the UTF-8
 * bytes of the key string as the key and Base64 text as the ciphertext form. The same routines
 * keep credentials as properties of a SharePoint site's root web. SaveCredentials joins the user
 * name, password and domain, encrypts them and stores the result. GetCredentials reads and
 * decrypts one entry under a prefixed name. GetCredentialKeys lists the entries carrying that
 * prefix, with the prefix removed.
 */
using Microsoft.SharePoint;
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Text;
using System.Web;


namespace BELRELIO.PowerWebForms
{
	public static class Encryption
	{
		public static string Encrypt(string input, string key)
		{
			byte[] raw = UTF8Encoding.UTF8.GetBytes(input);
			// The key string's UTF-8 bytes must be 16 or 24 bytes long for TripleDES to accept
			// them.
			TripleDESCryptoServiceProvider myTripleDES = new TripleDESCryptoServiceProvider
			{
				Key = UTF8Encoding.UTF8.GetBytes(key),
				Mode = CipherMode.ECB,
				Padding = PaddingMode.PKCS7
			};

			ICryptoTransform oICryptoTransform = myTripleDES.CreateEncryptor();
			// Pads and encrypts the whole input in one call; 5 bytes become one 8-byte block, and
			// 8 bytes become two blocks because PKCS7 always adds padding.
			byte[] output = oICryptoTransform.TransformFinalBlock(raw, 0, raw.Length);
			myTripleDES.Clear();
			return Convert.ToBase64String(output, 0, output.Length);
		}

		public static string Decrypt(string input, string key)
		{
			// Input must be Base64 text made by Encrypt with the same key, or decoding or
			// unpadding can throw.
			byte[] raw = Convert.FromBase64String(input);

			TripleDESCryptoServiceProvider myTripleDES = new TripleDESCryptoServiceProvider
			{
				Key = UTF8Encoding.UTF8.GetBytes(key),
				Mode = CipherMode.ECB,
				Padding = PaddingMode.PKCS7
			};

			ICryptoTransform oICryptoTransform = myTripleDES.CreateDecryptor();
			byte[] output = oICryptoTransform.TransformFinalBlock(raw, 0, raw.Length);
			myTripleDES.Clear();


			return System.Text.UTF8Encoding.UTF8.GetString(output);
		}


		internal static void SaveCredentials(string url, string name, string username, string password, string domain)
		{
			using (SPSite spSite = new SPSite(url))
			{
				// Allows the root web to accept the property writes below outside a validated form
				// post.
				spSite.RootWeb.AllowUnsafeUpdates = true;
				try
				{
					// Update
					if (spSite.RootWeb.Properties.ContainsKey(name))
					{
						// Clears any existing entry in both property stores and saves, so an empty
						// username leaves the entry removed.
						spSite.RootWeb.AllProperties[name] = null;
						spSite.RootWeb.Properties[name] = null;


						spSite.RootWeb.Properties.Update();
						spSite.RootWeb.Update();
					}
					//Insert
					if (!string.IsNullOrEmpty(username))
					{
						// The decrypted text takes the form username;password;domain.
						string inString = username + ";" + password + ";" + domain;
						inString = Encryption.Encrypt(inString, Utils.KEY);
						spSite.RootWeb.Properties.Add(name, inString);
						spSite.RootWeb.AllProperties.Add(name, inString);

						spSite.RootWeb.Properties.Update();
						spSite.RootWeb.Update();
					}
				}
				catch (System.Exception e)
				{
					throw e;
				}

			}
		}

		internal static string GetCredentials(string url, string name)
		{
			// Reads use the prefixed name, and a missing entry yields an empty string.
			name = "BPCPF_ST_CR_" + name;
			using (SPSite spSite = new SPSite(url))
			{
				try
				{
					if (spSite.RootWeb.Properties.ContainsKey(name))
					{
						string stored = spSite.RootWeb.Properties[name];
						return Encryption.Decrypt(stored, Utils.KEY);
					}
				}
				catch (System.Exception e)
				{
					throw e;
				}

			}
			return "";
		}

		internal static string[] GetCredentialKeys(string url)
		{
			// Keys are compared in lower case, and the prefix's length is cut off so callers get
			// only the part after it.
			string filter = "BPCPF_ST_CR_".ToLower();
			List<string> vals = new List<string>();
			using (SPSite spSite = new SPSite(url))
			{
				try
				{
					foreach (string key in spSite.RootWeb.Properties.Keys)
					{
						if (key.ToLower(Utils.CI_US).StartsWith(filter))
							vals.Add(key.Substring(filter.Length));
					}

				}
				catch (System.Exception e)
				{
					throw e;
				}
			}
			return vals.ToArray();
		}
	}
}
