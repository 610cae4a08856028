/*
 * Keeps a set of signature keys and reads or writes each signature's display name and visibility
 * as user options through an IFormOptions. Signatures can be reached two ways: the fixed
 * Signature1/Signature2 members, backed by separate key and name fields, and the indexed methods,
 * backed by the sigDetails list. A name is stored under the key plus "_NAME", and visibility under
 * the key itself as a "True"/"False" string. With no IFormOptions, names fall back to the key,
 * visibility reads false, and the setters that write options do nothing.
 */
using EDGE.CustomForms.Model;
using System;
using System.Collections.Generic;
using System.Linq;
using SyreRa.EDP;
using SyreRa.EDGE;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Extra.Helpers;




namespace EDGE.CustomForms.Helpers
{
    /// <summary>
    /// Allows these 2 signature options to be set in the SystemDateFilter class.
    /// </summary>
    public class SignatureOptions
    {
        private IFormOptions _formOptions = null;
        /// <summary>
        /// These defaults stay in use only after the list constructor, which never assigns these
        /// fields; the two-key constructor replaces all four.
        /// </summary>
        private string _signatureKey1 = "signature_1";
        private string _signatureName1 = "signature_1_name";
        private string _signatureKey2 = "signature_2";
        private string _signatureName2 = "signature_2_name";

        /// <summary>
        /// Being a struct, an entry read from the list is a copy, so a change must be written back
        /// into the list, as SetKey does.
        /// </summary>
        private struct SignatureDetails
        {
            public string key;
            public string name;
            public bool visible;
        }

        /// <summary>
        /// Filled by the constructors and AddNewSignature.
        /// </summary>
        List<SignatureDetails> sigDetails = new List<SignatureDetails>();

        
        /// <summary>
        /// Sets the fixed fields and also appends both keys to sigDetails, so at construction
        /// indexes 0 and 1 mirror Signature1 and Signature2. For example, keys "A" and "B" give
        /// name options "A_NAME" and "B_NAME".
        /// </summary>
        public SignatureOptions(IFormOptions formOptions, string signatureKey1, string signatureKey2)
        {
            _formOptions = formOptions;
            _signatureKey1 = signatureKey1;
            _signatureName1 = signatureKey1 + "_NAME";
            _signatureKey2 = signatureKey2;
            _signatureName2 = signatureKey2 + "_NAME";
            AddNewSignature(signatureKey1);
            AddNewSignature(signatureKey2);
        }

        /// <summary>
        /// Constructor that is passed an array of string with the signature keys
        /// </summary>
        /// <param name="formOptions"></param>
        /// <param name="signatureKeys"></param>
        public SignatureOptions(IFormOptions formOptions, List<string> signatureKeys)
        {
            _formOptions = formOptions;
            // Fills only sigDetails; the Signature1/Signature2 members keep
            // "signature_1"/"signature_1_name" and "signature_2"/"signature_2_name" and do not
            // follow this list.
            foreach (string strKey in signatureKeys)
            {
                SignatureDetails sd = new SignatureDetails();

                sd.key = strKey;
                sd.name = strKey + "_NAME";
                sigDetails.Add(sd);
            }
        }

        /// <summary>
        /// Appends at the end, so the new index equals the previous count. Duplicate keys are not
        /// checked and give two entries sharing the same options.
        /// </summary>
        public void AddNewSignature(string signatureKey)
        {
            SignatureDetails sd = new SignatureDetails();

            sd.key = signatureKey;
            sd.name = signatureKey + "_NAME";
            sigDetails.Add(sd);
        }

        /// <summary>
        /// Gets a list of the keys for all of the signatures
        /// </summary>
        /// <returns>The list of string</returns>
        public List<string> GetKeys()
        {
            List<string> keys = new List<string>();
            foreach (SignatureDetails sd in sigDetails)
            {
                keys.Add(sd.key);
            }
            return keys;
        }

        /// <summary>
        /// Get a key at a certain index
        /// </summary>
        /// <param name="index">The index</param>
        /// <returns></returns>
        public string GetKey(int index)
        {
            // The list is copied to an array before indexing, so an index outside 0..Count-1
            // throws IndexOutOfRangeException.
            return sigDetails.ToArray()[index].key;
        }

        /// <summary>
        /// Set the key at a certain index
        /// </summary>
        /// <param name="index">The index</param>
        /// <param name="key"></param>
        public void SetKey(int index, string key)
        {
            // The copied struct is changed and stored back, or the change would be lost. Only the
            // key changes; the name option stays the old key plus "_NAME".
            SignatureDetails sd = sigDetails[index];
            sd.key = key;
            sigDetails[index] = sd;
        }

        /// <summary>
        /// Setting a key here leaves the matching name field and the sigDetails entry unchanged.
        /// </summary>
        public string Signature1Key { get { return _signatureKey1; } set { _signatureKey1 = value; } }
        public string Signature2Key { get { return _signatureKey2; } set { _signatureKey2 = value; } }

        public string getSignatureName(int index) 
        {
            SignatureDetails sd = sigDetails.ToArray()[index];

            string key = sd.key;
            string name = sd.name;
            string returnValue = key;
            // Example: key "sig" with option "sig_NAME" unset or empty returns "sig"; without
            // IFormOptions the key is returned directly.
            if (_formOptions != null)
            {
                returnValue = _formOptions.GetUserOption(name);
                if (string.IsNullOrEmpty(returnValue))
                {
                    returnValue = key;
                }
            }

            return returnValue;
        }

        public void setSignatureName(int index, string value)
        {
            if (_formOptions != null)
            {
                SignatureDetails sd = sigDetails.ToArray()[index];
                _formOptions.SetUserOption(sd.name, value);
            }
        }

        public string Signature1Name
        {
            get
            {
                // Falls back to _signatureKey1 when the stored name is empty; Signature2Name does
                // the same with the second pair.
                string returnValue = _signatureKey1;
                if (_formOptions != null)
                {
                    returnValue = _formOptions.GetUserOption(_signatureName1);
                    if (string.IsNullOrEmpty(returnValue))
                    {
                        returnValue = _signatureKey1;
                    }
                }
                return returnValue;
            }
            set
            {
                if (_formOptions != null)
                {
                    _formOptions.SetUserOption(_signatureName1, value);
                }
            }
        }

        public bool getSignatureVisible(int index)
        {
            if (_formOptions != null)
            {
                SignatureDetails sd = sigDetails.ToArray()[index];
                // Visibility is read under the key itself, so index 0 shares its option with
                // Signature1Visable while both hold the same key.
                return GetBooleanOption(_formOptions, sd.key);
            }

            return false;
        }

        public void setSignatureVisible(int index, bool value)
        {
            if (_formOptions != null)
            {
                SignatureDetails sd = sigDetails.ToArray()[index];
                SetBooleanOption(_formOptions, sd.key, value);
            }
        }

        public bool Signature1Visable
        {
            get { return _formOptions != null && GetBooleanOption(_formOptions, _signatureKey1); }
            set { if (_formOptions != null) SetBooleanOption(_formOptions, _signatureKey1, value); } 
        }

        public string Signature2Name
        {
            get
            {
                string returnValue = _signatureKey2;
                if (_formOptions != null)
                {
                    returnValue = _formOptions.GetUserOption(_signatureName2);
                    if (string.IsNullOrEmpty(returnValue))
                    {
                        returnValue = _signatureKey2;
                    }
                }
                return returnValue;
            }
            set
            {
                if (_formOptions != null)
                {
                    _formOptions.SetUserOption(_signatureName2, value);
                }
            }
        }

        public bool Signature2Visable
        {
            get { return _formOptions != null && GetBooleanOption(_formOptions, _signatureKey2); }
            set { if (_formOptions != null) SetBooleanOption(_formOptions, _signatureKey2, value); }
        }

        /// <summary>
        /// Boolean.TryParse accepts "true"/"false" in any case; a missing, null or unparsable value
        /// reads as false.
        /// </summary>
        private bool GetBooleanOption(IFormOptions formOptions, string optionName)
        {
            string valueString = formOptions.GetUserOption(optionName);
            bool returnBool = false;
            if (Boolean.TryParse(valueString, out returnBool))
            {
                return returnBool;
            }

            return false;
        }

        private void SetBooleanOption(IFormOptions formOptions, string optionName, bool value)
        {
            // bool.ToString writes "True" or "False", which GetBooleanOption parses back.
            formOptions.SetUserOption(optionName, value.ToString());
        }

    }
}
