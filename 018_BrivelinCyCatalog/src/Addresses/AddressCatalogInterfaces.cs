using System;
using System.Collections.Generic;

using System.Drawing;

namespace Brivelin.CyCatalog.Addresses
{
    /// <summary>
    /// This class allows us to pass additional information with our  
    /// search button click event.
    /// </summary>
    public class AddressCatalogSearchEventArgs : EventArgs
    {
        AddressDataFilter _filter;

        public AddressCatalogSearchEventArgs(AddressDataFilter filter)
        {
            _filter = filter;
        }

        public AddressDataFilter Filter
        {
            get
            {
                return _filter;
            }
            set
            {
                _filter = value;
            }
        }
    }

    /// <summary>
    /// Concrete implementation of the AddressData.  The address catalog 
    /// and the catalog tree view use this object to pass information back and forth.
    /// The object contains all the information necessay for one tuple in the 
    /// adress.mdb (also containing business segments).
    /// </summary>
    public class AddressData
    {
        private string          _company            = string.Empty;
        private string          _name               = string.Empty;
        private string          _firstName          = string.Empty;
        private string          _postalCode         = string.Empty;
        private string          _town               = string.Empty;
        private string          _address            = string.Empty;
        private string          _phone              = string.Empty;
        private string          _fax                = string.Empty;
        private string          _eMail              = string.Empty;
        /// <summary>
        /// Starts as an empty list that belongs to this instance. The setter stores the caller's
        /// list, so both then share it.
        /// </summary>
        private List<string>    _workingZones       = new List<string>();
        private Image           _logo               = null;
        /// <summary>
        /// Starts as a fresh BusinessSegmentInfo so that Equals and GetHashCode can call it without
        /// a null check.
        /// </summary>
        private BusinessSegmentInfo    _businessInfo       = new BusinessSegmentInfo();
        private string          _url                = string.Empty;
        /// <summary>
        /// Defaults to the enum's zero value until it is assigned.
        /// </summary>
        private WorkingStatus   _workingStatus;
        private string          _jobTitle           = string.Empty;
        private string          _comment            = string.Empty;

        public AddressData()
        {
        }

        /*
        //
        // properties
        //
        */
        /// <summary>
        /// Gets or sets the company.
        /// </summary>
        public string Company
        {
            get{return _company;}
            set
            {_company = value;}
        }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        public string Name
        {
            get{return _name;}
            set{_name = value;}
        }

        /// <summary>
        /// Gets or sets the first name.
        /// </summary>
        public string FirstName
        {
            get{return _firstName;}
            set{_firstName = value;}
        }

        /// <summary>
        /// Gets or sets the Working Radius
        /// </summary>
        public List<string> WorkingRadius
        {
            get{return _workingZones;}
            set{_workingZones = value;}
        }

        /// <summary>
        /// Gets or sets the Postal Code.
        /// </summary>
        public string PostalCode
        {
            get{return _postalCode;}
            set{_postalCode = value;}
        }

        /// <summary>
        /// Gets or sets the Town.
        /// </summary>
        public string Town
        {
            get{return _town;}
            set{_town = value;}
        }

        /// <summary>
        /// Gets or sets the Address.
        /// </summary>
        public string Address
        {
            get{return _address;}
            set{_address = value;}
        }

        /// <summary>
        /// Gets or sets the Phone.
        /// </summary>
        public string Phone
        {
            get{return _phone;}
            set{_phone = value;}
        }

        /// <summary>
        /// Gets or sets the Fax.
        /// </summary>
        public string Fax
        {
            get{return _fax;}
            set{_fax = value;}
        }

        /// <summary>
        /// Gets or sets the E-Mail.
        /// </summary>
        public string EMail
        {
            get{return _eMail;}
            set{_eMail = value;}
        }

        /// <summary>
        /// Gets or sets the Logo.
        /// </summary>
        public Image Logo
        {
            get{return _logo;}
            set{_logo = value;}
        }

        /// <summary>
        /// Gets or sets the BusinessSegmentInfo.
        /// </summary>
        public BusinessSegmentInfo BusinessesInfo
        {
            get{return _businessInfo;}
            set{_businessInfo = value;}
        }

        /// <summary>
        /// Gets or sets the Url.
        /// </summary>
        public string Url
        {
            get{return _url;}
            set{_url = value;}
        }

        /// <summary>
        /// Gets or sets the Comment.
        /// </summary>
        public string Comment
        {
            get{return _comment;}
            set{_comment = value;}
        }

        /// <summary>
        /// Gets or sets the Jobtitle.
        /// </summary>
        public string JobTitle
        {
            get{return _jobTitle;}
            set{_jobTitle = value;}
        }


        /// <summary>
        /// Gets or sets the WorkingStatus.
        /// </summary>
        public WorkingStatus WorkingStatus
        {
            get{return _workingStatus;}
            set{_workingStatus = value;}
        }


        /*
        //
        // methods
        //
        */
        public override bool Equals(object obj)
        {
            // Values of any other type, or null, are never equal. Name is not part of the
            // comparison.
            AddressData ad = obj as AddressData;
            if(ad == null)
                return false;
            if(_company == ad._company)
                if(_firstName == ad._firstName && _postalCode == ad._postalCode)
                    if(_town == ad._town)
                        if(_address == ad._address)
                            if(_phone == ad._phone)
                                if(_fax == ad._fax)
                                    if(_eMail == ad._eMail)
                                        if(_workingZones == ad._workingZones)
                                            if(_logo == ad._logo)
                                                if(_businessInfo.Equals(ad._businessInfo))
                                                    if(_url == ad._url)
                                                        if(_workingStatus == ad._workingStatus)
                                                            if(_jobTitle == ad._jobTitle)
                                                                if(_comment == ad._comment)
                                                                    return true;
            return false;
        }

        /// <summary>
        /// Built from the same fields as Equals, so equal objects hash alike. A null string field
        /// throws here. The logo is the only field with a null guard.
        /// </summary>
        public override int GetHashCode()
        {
            return _company.GetHashCode() ^ _firstName.GetHashCode() ^ _postalCode.GetHashCode() ^ _town.GetHashCode() ^ _address.GetHashCode ()^
                   _phone.GetHashCode() ^ _fax.GetHashCode() ^ _eMail.GetHashCode() ^ _workingZones.GetHashCode() ^ 
                   (_logo != null ? _logo.GetHashCode() : 0) ^ _businessInfo.GetHashCode() ^ _url.GetHashCode() ^ _workingStatus.GetHashCode()
                    ^ _jobTitle.GetHashCode() ^ _comment.GetHashCode();
        }

        public static bool operator ==(AddressData left, AddressData right)
        {
            // Covers two null operands and the same instance, without calling Equals.
            if(ReferenceEquals(left, right))
            {
                return true;
            }

            // Exactly one null operand is unequal. This check has to come before left.Equals,
            // which would throw on a null left.
            if(ReferenceEquals(left, null) || ReferenceEquals(right, null))
            {
                return false;
            }

            return(left.Equals(right));
        }

        public static bool operator !=(AddressData left, AddressData right)
        {
            // Defined through == so that the null rules of both operators stay the same.
            return !(left == right);
        }
    
    }

    /// <summary>
    /// Contains all search parameters fro,m the addresses.mdb SQL-query. Based on the PostalCodeSearchOptions we 
    /// construct the SQl-string
    /// </summary>
    public class AddressDataFilter
    {
        private PostalCodeSearchOption  _postalCodeSearchOptions;
        private List<string>    _federaleStates   = new List<string >();
        /// <summary>
        /// Defaults to the range 13500 to 13599. The two setters write into this shared array by
        /// index.
        /// </summary>
        private string[]        _postalCodeMinMax = new string []{"13500","13599"};
        private BusinessSegmentInfo    _businessFilter   = new BusinessSegmentInfo();
        /// <summary>
        /// Name starts as null, unlike the string fields of AddressData.
        /// </summary>
        private string          _name;

        public AddressDataFilter()
        {
        }

        /*
        //
        // properties
        //
        */
        /// <summary>
        /// Gets or sets the Federal States.
        /// </summary>
        public List<string> FederaleStates
        {
            get{return _federaleStates;}
            set{_federaleStates = value;}
        }

        /// <summary>
        /// Gets or sets the Postal-Code-Min.
        /// </summary>
        public string PostalCodeMin
        {
            get{return _postalCodeMinMax[0];}
            set{
                _postalCodeMinMax[0] = value;
                // add 0 for sql search
                while(_postalCodeMinMax[0].Length < 5)
                    _postalCodeMinMax[0] = _postalCodeMinMax[0].Insert(0, @"0");
            }
        }

        /// <summary>
        /// Gets or sets the Postal-Code-Max.
        /// </summary>
        public string PostalCodeMax
        {
            get{return _postalCodeMinMax[1];}
            set{
                // Uses the same padding as PostalCodeMin. For example, "9" becomes "00009".
                _postalCodeMinMax[1] = value;
                // add 0 for sql search
                while(_postalCodeMinMax[1].Length < 5)
                    _postalCodeMinMax[1] = _postalCodeMinMax[1].Insert(0, @"0");
            }
        }

        /// <summary>
        /// This property is used for property searches. It holds the search filter string.
        /// </summary>
        public BusinessSegmentInfo BusinessFilter
        {
            get { return _businessFilter; }
            set { _businessFilter = value; }
        }
        
        /// <summary>
        /// Gets or sets the Name.
        /// </summary>
        public string Name
        {
            get{return _name;}
            set{_name = value;}
        }

        /// <summary>
        /// Gets or sets the PostalCodeSearchOption.
        /// </summary>
        public PostalCodeSearchOption PostalCodeSearchOptions
        {
            get { return _postalCodeSearchOptions; }
            set { _postalCodeSearchOptions = value; }
        }
    }
}
