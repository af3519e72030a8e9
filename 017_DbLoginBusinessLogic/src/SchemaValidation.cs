/*
 * Loads an application's XML schema text through ServerDAC for a given name and version, compiles
 * it once in the constructor, and uses it to judge user-data option name and value pairs. Field
 * definitions are rebuilt on each request by walking every global element's sequence down to its
 * anonymous USERDATA child. Constraints are rebuilt from the appinfo markup of top-level
 * annotations, and their allowed values come from a DefaultValues/CONFIG block. ValidateSchema
 * combines the two: a constraint's value list wins when present, otherwise the field's enumeration
 * or type name decides. The constructor, both getters and ValidateSchema catch exceptions, so a
 * missing or broken schema gives empty lists or a false result instead of an error.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using System.Xml.Schema;
using DbLogin.BusinessEntities;
using DbLogin.DataAccess;
using System.IO;
using DbLogin.CommonUtils;

namespace DbLogin.BusinessLogic
{
    /// <summary>
    /// Holds one compiled schema per instance and caches nothing else, so every Fields, Constraints
    /// or ValidateSchema call walks the schema again and returns new lists.
    /// </summary>
    public class SchemaValidation
    {
        /// <summary>
        /// Schema Definition
        /// </summary>
        private string _schema = string.Empty;
        /// <summary>
        /// Fields defined in schema files
        /// </summary>
        private Fields _fields = null;
        /// <summary>
        /// Constraints defined in schema file
        /// </summary>
        private ConstraintInfoList _constraints = null;
        /// <summary>
        /// Schema object that defined in schema files
        /// </summary>
        private XmlSchema _applicationSchema = null;
        /// <summary>
        /// Application object instantce
        /// </summary>
        private string _appName = string.Empty;
        /// <summary>
        /// Assigned with _appName before the schema is fetched, so ApplicationName and Version
        /// report the requested values even when loading fails.
        /// </summary>
        private string _version = string.Empty;
        
        /// <summary>
        /// Application Name
        /// </summary>
        public string ApplicationName { get { return _appName; } }
        /// <summary>
        /// Application Version
        /// </summary>
        public string Version { get { return _version; } }
        /// <summary>
        /// Constructor function
        /// </summary>
        /// <param name="applicationName">Application Name</param>
        /// <param name="version">Application Version</param>
        public SchemaValidation(string applicationName, string version)
        {
            // The outer catch covers failures outside parsing, such as the data-access call
            // throwing or returning null, which makes the StringReader constructor throw.
            try
            {
                _appName = applicationName;
                _version = version;
                ServerDAC dac = new ServerDAC();
                _schema = dac.GetApplicationSchema(applicationName, version);
                using (StringReader reader = new StringReader(_schema))
                {
                    XmlTextReader textReader = null;
                    try
                    {
                        textReader = new XmlTextReader(reader);
                        // With the reader's resolver cleared, external resources such as a DTD
                        // named in the schema text are not fetched while it is read.
                        textReader.XmlResolver = null;
                        // Read and Compile are given no event handler, so schema errors throw. A
                        // schema that reads but fails to compile is dropped, so ValidateSchema
                        // rejects every pair.
                        _applicationSchema = XmlSchema.Read(textReader, null);
                        _applicationSchema.Compile(null);
                    }
                    catch
                    {
                        // A null _applicationSchema is the marker the rest of the class checks:
                        // the getters then return empty lists.
                        _applicationSchema = null;
                    }
                    finally
                    {
                        if (textReader != null) { textReader.Close(); }
                    }
                }
            }
            catch
            {
                // _schema is reset as well, so after any loading failure both the text and the
                // compiled schema read as absent.
                _schema = string.Empty;
                _applicationSchema = null;
            }
        }
        /// <summary>
        /// Fields defined in schema file
        /// </summary>
        public Fields Fields
        {
            get
            {
                // Starts as an empty Fields object, so the getter returns an empty list rather
                // than null when there is no compiled schema or the walk throws.
                Fields fields = new Fields();
                try
                {
                    // IsCompiled guards the walk because it reads ElementType, ElementSchemaType,
                    // BaseXmlSchemaType and ContentTypeParticle, which are filled only by Compile.
                    if (_applicationSchema != null && _applicationSchema.IsCompiled)
                    {
                        fields = GetFieldsFromSchema(_applicationSchema, "USERDATA");
                    }
                }
                catch
                {
                }
                return fields;
            }
        }
        /// <summary>
        /// Constraints defined in schema file
        /// </summary>
        public ConstraintInfoList Constraints
        {
            get
            {
                // As with Fields, an empty list covers a missing schema. GetContraints catches its
                // own errors and returns whatever it gathered before a failure.
                ConstraintInfoList constraints = new ConstraintInfoList();
                try
                {
                    if (_applicationSchema != null && _applicationSchema.IsCompiled)
                    {
                        constraints = GetContraints(_applicationSchema);
                    }
                }
                catch
                {
                }
                return constraints;
            }
        }
        /// <summary>
        /// Check if the name/value pair exist in schema
        /// </summary>
        /// <param name="optionName">Field Name</param>
        /// <param name="optionValue">Field Value</param>
        /// <returns>True: pair exist False: pair does not exist</returns>
        public bool ValidateSchema(string optionName, string optionValue)
        {
            // isValid starts true, so a name that no USERDATA field declares is accepted without
            // any check.
            bool isValid = true;

            ConstraintInfoList constraints = new ConstraintInfoList();
            Fields fields = new Fields();

            if (_applicationSchema == null)
            {
                return false;
            }

            // Exceptions are swallowed and the pair is then rejected.
            // For example, a null optionValue reaching ValidateField makes value.Equals throw.
            try
            {
                if (_applicationSchema != null && _applicationSchema.IsCompiled)
                {
                    // Both lists are rebuilt on every call, so validating many pairs costs two
                    // full schema walks per pair.
                    fields = GetFieldsFromSchema(_applicationSchema, "USERDATA");
                    constraints = GetContraints(_applicationSchema);
                }

                // == is an ordinal, case-sensitive comparison, so "color" does not match a field
                // named "Color".
                if (fields.Exists(obj => (obj.FieldName == optionName)))
                {
                    // A constraint overrides the field's own rules only when DefaultValues gave it
                    // a value list. For example, a Color constraint whose CONFIG values are Red
                    // and Blue has "Red" and "Green" judged by IsContainValue against that list,
                    // whatever enumeration the field declares. A constraint without values falls
                    // through to ValidateField.
                    if (constraints.IsConstraintExisted(optionName) && constraints[optionName].AvailableValues != null)
                    {
                        isValid = constraints.IsContainValue(optionName, optionValue);
                    }
                    else
                    {
                        FieldInfo field = fields[optionName];
                        isValid = ValidateField(field, optionValue);
                    }
                }
            }
            catch
            {
                isValid = false;
            }
            return isValid;
        }
        /// <summary>
        /// Check if value of the field is legal
        /// </summary>
        /// <param name="field">FieldInfo object</param>
        /// <param name="value">Field Value</param>
        /// <returns>True: Value is legal False: Value of field is illegal</returns>
        private bool ValidateField(FieldInfo field, string value)
        {
            // true is the fallback for a TypeName that no case names, including null, so such
            // fields accept any value.
            bool isValid = true;

            // FieldValues holds the enumeration literals collected by TraceUserDataField. When
            // there are any, only an exact, case-sensitive match passes and the type checks are
            // skipped. For example, ["Red", "Blue"] accepts "Red" and rejects "red".
            if (field.FieldValues != null && field.FieldValues.Count > 0)
            {
                isValid = field.FieldValues.Exists(v => value.Equals(v));
                return isValid;
            }
            // TypeName is an XmlTypeCode name, so xs:int gives "Int" and xs:integer gives
            // "Integer", hence the shared case. The checks are string extension methods from
            // DbLogin.CommonUtils.
            switch (field.TypeName)
            {
                case "String":
                    isValid = true; break;
                case "Integer":
                case "Int":
                    isValid = value.IsIntValue(); break;
                case "Char":
                    isValid = value.IsCharValue(); break;
                case "Short":
                    isValid = value.IsShortValue(); break;
                case "Long":
                    isValid = value.IsLongValue(); break;
                case "Boolean":
                    isValid = value.IsBoolValue(); break;
                case "Decimal":
                    isValid = value.IsDecimalValue(); break;
                case "Float":
                    isValid = value.IsFloatValue(); break;
                case "Double":
                    isValid = value.IsDoubleValue(); break;
            }
            return isValid;
        }
        /// <summary>
        /// Retrieve fields from schema
        /// </summary>
        /// <param name="applicationSchema">XmlSchema object</param>
        /// <param name="dataName">Data Element</param>
        /// <returns>Instance of Fields object</returns>
        private Fields GetFieldsFromSchema(XmlSchema applicationSchema, string dataName)
        {
            Fields fields = new Fields();

            // Elements holds only global elements after compilation. Each one with a complex type
            // is searched, so every global element with a USERDATA child adds fields.
            foreach (XmlSchemaElement elem in applicationSchema.Elements.Values)
            {
                XmlSchemaComplexType ctc = elem.ElementType as XmlSchemaComplexType;
                if (ctc != null)
                {
                    // The content is taken to be a sequence. Other content leaves sc null and the
                    // loop throws, which the callers' catch blocks turn into an empty list or a
                    // rejection.
                    XmlSchemaSequence sc = ctc.ContentTypeParticle as XmlSchemaSequence;
                    FieldInfo fieldInfo = new FieldInfo();
                    foreach (XmlSchemaObject item in sc.Items)
                    {
                        XmlSchemaParticle particle = item as XmlSchemaParticle;
                        XmlSchemaElement itemElement = particle as XmlSchemaElement;
                        if (itemElement != null)
                        {
                            // Matched by local Name, so USERDATA must be declared inline. An
                            // element brought in by ref has no Name and is not found.
                            if (itemElement.Name == "USERDATA")
                            {
                                TraceUserDataField(itemElement, ref fields);
                            }
                        }
                    }
                }
            }

            return fields;
        }
        /// <summary>
        /// Retrieve USERDATA defined in schema file
        /// </summary>
        /// <param name="elem">XmlSchemaElement object</param>
        /// <param name="fields">Returned Fields instance</param>
        private void TraceUserDataField(XmlSchemaElement elem, ref Fields fields)
        {
            // Only an anonymous type (null Name) declared inside USERDATA is walked. A USERDATA
            // element typed by a named type adds no fields.
            XmlSchemaType elemType = elem.ElementSchemaType;
            if (elemType != null && elemType.Name == null)
            {
                XmlSchemaComplexType typ = (XmlSchemaComplexType)elemType;
                XmlSchemaSequence seq = typ.ContentTypeParticle as XmlSchemaSequence;

                // The foreach casts each item to XmlSchemaElement, so the sequence must hold only
                // element declarations. Another particle throws here.
                foreach (XmlSchemaElement itemElement in seq.Items)
                {
                    FieldInfo field = new FieldInfo();
                    // An empty list rather than null, so ValidateField's Count check treats the
                    // field as having no enumeration.
                    field.FieldValues = new List<string>();
                    // QualifiedName.Name is the local name, filled for ref elements too.
                    // ValidateSchema compares it with optionName.
                    field.FieldName = itemElement.QualifiedName.Name;
                    //1)the data type is simple type;

                    if (itemElement.ElementSchemaType is XmlSchemaSimpleType)
                    {
                        if (itemElement.ElementSchemaType is XmlSchemaSimpleType)
                        {
                            XmlSchemaSimpleTypeRestriction restriction = (itemElement.ElementSchemaType as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction;
                            foreach (XmlSchemaObject item in restriction.Facets)
                            {
                            }
                        }
                    }
                    else if (itemElement.ElementSchemaType is XmlSchemaComplexType)
                    {
                        XmlSchemaComplexType xsct = itemElement.ElementSchemaType as XmlSchemaComplexType;
                        XmlSchemaContentModel xsm = xsct.ContentModel;

                        // TypeName comes from the built-in ancestor found by GetBaseType. For
                        // example, a base chain ColorType → xs:string gives "String".
                        XmlSchemaDatatype baseType = GetBaseType(xsct);
                        // A null Datatype gives a null TypeName, which ValidateField accepts for
                        // any value.
                        field.TypeName = baseType != null ? baseType.TypeCode.ToString() : null;

                        // BaseXmlSchemaType is the direct base, such as the named simple type a
                        // simpleContent extension builds on. Enumerations are read only from that
                        // base, not from types further up.
                        if (xsct.BaseXmlSchemaType is XmlSchemaSimpleType)
                        {
                            XmlSchemaSimpleTypeRestriction restriction = (xsct.BaseXmlSchemaType as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction;
                            // A list or union base has other content and contributes no values.
                            if (restriction != null)
                            {
                                // Only xs:enumeration facets are listed. Their values are the
                                // permitted literals.
                                foreach (XmlSchemaObject item in restriction.Facets)
                                {
                                    XmlSchemaFacet facet = item as XmlSchemaFacet;
                                    if (facet is XmlSchemaEnumerationFacet)
                                    {
                                        field.FieldValues.Add(facet.Value);
                                    }
                                }
                            }
                        }
                    }

                    // Every child is added, including simple-typed ones, which end with no
                    // TypeName and no values.
                    fields.Add(field);
                }
            }
        }

        /// <summary>
        /// Retrieve Constraint information from Schema
        /// </summary>
        /// <param name="applicationSchema">XmlSchema object</param>
        /// <param name="optionName">Option Name</param>
        /// <param name="dataType">Data Type</param>
        /// <param name="constraint">Return constraint object</param>
        private void GetContraintDetail(XmlSchema applicationSchema, string optionName, string dataType, ref ConstraintInfo constraint)
        {
            // Walks the same global elements as GetFieldsFromSchema. Exceptions here reach
            // GetContraints, whose catch ends its whole scan.
            foreach (XmlSchemaElement elem in applicationSchema.Elements.Values)
            {
                XmlSchemaComplexType ctc = elem.ElementType as XmlSchemaComplexType;
                if (ctc != null)
                {
                    XmlSchemaSequence sc = ctc.ContentTypeParticle as XmlSchemaSequence;
                    foreach (XmlSchemaObject item in sc.Items)
                    {
                        XmlSchemaParticle particle = item as XmlSchemaParticle;
                        XmlSchemaElement itemElement = particle as XmlSchemaElement;
                        if (itemElement != null)
                        {
                            if (itemElement.Name == "CONFIG")
                            {
                                TraceConfig(itemElement, optionName, ref constraint);
                            }
                            else if (itemElement.Name == "USERDATA")
                            {
                                TraceUserData(itemElement, optionName, ref constraint);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Retrieve constraints from schema
        /// </summary>
        /// <param name="applicationSchema">XmlSchema object</param>
        /// <returns>ConstraintsList object</returns>
        private ConstraintInfoList GetContraints(XmlSchema applicationSchema)
        {
            ConstraintInfoList constraints = new ConstraintInfoList();
            try
            {
                // Items holds top-level objects in document order, so constraints from all
                // annotations gather in one list in the order written.
                foreach (XmlSchemaObject xsobj in applicationSchema.Items)
                {
                    XmlSchemaAnnotation annt = xsobj as XmlSchemaAnnotation;
                    if (annt != null)
                    {
                        // Only each annotation's first item is read. An appinfo placed after
                        // xs:documentation is skipped, and an empty annotation throws, which ends
                        // the scan.
                        XmlSchemaAppInfo appInfo = annt.Items[0] as XmlSchemaAppInfo;
                        if (appInfo != null)
                        {
                            XmlNode[] xns = appInfo.Markup;
                            foreach (XmlNode xn in xns)
                            {
                                if (xn != null)
                                {
                                    if (xn.Name == "Constraints")
                                    {
                                        foreach (XmlNode xnode in xn.ChildNodes)
                                        {
                                            if (xnode.Name == "Constraint")
                                            {
                                                ConstraintInfo info = new ConstraintInfo();
                                                // A Constraint without a field child throws, so only
                                                // the constraints read before it are kept.
                                                info.FieldName = xnode["field"].InnerText;
                                                // The four kinds are tested in this order and the
                                                // first child present wins. With none of them,
                                                // ConstraintType and TargetTypeName keep their
                                                // ConstraintInfo defaults.
                                                if (xnode["listOf"] != null)
                                                {
                                                    info.ConstraintType = "listOf";
                                                    info.TargetTypeName = xnode["listOf"].InnerText;
                                                }
                                                else if (xnode["oneOf"] != null)
                                                {
                                                    info.ConstraintType = "oneOf";
                                                    info.TargetTypeName = xnode["oneOf"].InnerText;

                                                }
                                                else if (xnode["opaque"] != null)
                                                {
                                                    info.ConstraintType = "opaque";
                                                    info.TargetTypeName = xnode["opaque"].InnerText;

                                                }
                                                else if (xnode["externalList"] != null)
                                                {
                                                    info.ConstraintType = "externalList";
                                                    info.TargetTypeName = xnode["externalList"].InnerText;
                                                }
                                                // '!' is not a regex metacharacter, so this is a
                                                // literal split: "USERDATA!Color" gives TagName
                                                // "USERDATA" and FieldName "Color". A name without
                                                // '!' leaves TagName unset.
                                                string[] names = System.Text.RegularExpressions.Regex.Split(info.FieldName, "!");
                                                if (names.Length > 1)
                                                {
                                                    info.TagName = names[0];
                                                    info.FieldName = names[1];
                                                }
                                                // Only the last segment of the target is kept, so
                                                // "CONFIG!Colors" becomes "Colors". A null
                                                // TargetTypeName makes Regex.Split throw, which ends
                                                // the scan.
                                                string[] tTypename = System.Text.RegularExpressions.Regex.Split(info.TargetTypeName, "!");
                                                if (tTypename != null && tTypename.Length > 0)
                                                {
                                                    info.TargetTypeName = tTypename[tTypename.Length - 1];
                                                }

                                                // Only USERDATA-tagged constraints are kept. Each is
                                                // first completed by GetContraintDetail, which sets
                                                // FieldType from the matching USERDATA child.
                                                if (info.TagName == "USERDATA")
                                                {
                                                    GetContraintDetail(applicationSchema, info.FieldName, "USERDATA", ref info);
                                                    constraints.Add(info);
                                                }
                                            }
                                        }
                                    }
                                    // DefaultValues fills only constraints already in the list, so
                                    // it must follow the Constraints node in the markup or sit in
                                    // a later annotation.
                                    if (xn.Name == "DefaultValues")
                                    {
                                        foreach (XmlNode xnode in xn.ChildNodes)
                                        {
                                            if (xnode.Name == "CONFIG")
                                            {
                                                foreach (ConstraintInfo info in constraints)
                                                {
                                                    XmlNodeList lst = xnode.SelectNodes(info.TargetTypeName + "/*");
                                                    // Without a match the constraint keeps its current
                                                    // values. A later CONFIG node that matches replaces
                                                    // the list rather than extending it.
                                                    if (lst.Count != 0)
                                                    {
                                                        info.AvailableValues = new List<string>();
                                                        foreach (XmlNode xord in lst)
                                                        {
                                                            // A matched child without a Name attribute throws,
                                                            // which ends the scan and leaves this constraint
                                                            // with the values read so far.
                                                            info.AvailableValues.Add(xord.Attributes["Name"].Value);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception) { }
            // Because the catch only leaves the loop, this returns every constraint completed
            // before a failure.
            return constraints;
        }

        /// <summary>
        /// find the existence of base type if need
        /// </summary>
        /// <param name="ctc">XmlSchemaComplexType object</param>
        /// <returns>Datatype value</returns>
        private XmlSchemaDatatype GetBaseType(XmlSchemaComplexType ctc)
        {
            // The climb starts at the direct base of ctc, never at ctc itself. BaseXmlSchemaType
            // is set only after Compile.
            XmlSchemaType baseType = ctc.BaseXmlSchemaType;
            // Climbs until the parent is anyAtomicType, which is the primitive type (xs:string,
            // xs:decimal, ...), until the current type is anonymous, or until there is no parent
            // (anyType). A built-in type has no Name, so the climb stops at the first built-in
            // type reached: xs:int, or a named type derived from it, gives Int.
            while (baseType.BaseXmlSchemaType != null && baseType.BaseXmlSchemaType.TypeCode != XmlTypeCode.AnyAtomicType && baseType.Name != null)
            {
                baseType = baseType.BaseXmlSchemaType;
            }
            return baseType.Datatype;
        }

        /// <summary>
        /// Retrieve CONFIG definitions in schema files
        /// </summary>
        /// <param name="elem">XmlSchemaElement object</param>
        /// <param name="eleName">Element Name</param>
        /// <param name="constraint">Retrun constraint object</param>
        private void TraceConfig(XmlSchemaElement elem, string eleName, ref ConstraintInfo constraint)
        {
            XmlSchemaType elemType = elem.ElementSchemaType;
            if (elemType != null && elemType.Name == null)
            {
                XmlSchemaComplexType typ = (XmlSchemaComplexType)elemType;
                XmlSchemaSequence seq = typ.ContentTypeParticle as XmlSchemaSequence;

                foreach (XmlSchemaElement itemElement in seq.Items)
                {
                    if (!(itemElement.ElementSchemaType is XmlSchemaSimpleType))
                    {
                        if (itemElement.ElementSchemaType is XmlSchemaComplexType)
                        {
                            XmlSchemaComplexType xsct = itemElement.ElementSchemaType as XmlSchemaComplexType;
                            XmlSchemaParticle contentParticle = xsct.ContentTypeParticle;
                            XmlSchemaParticle xsp = ((XmlSchemaComplexType)itemElement.ElementSchemaType).ContentTypeParticle;
                            if (xsp is XmlSchemaGroupBase)
                            {
                                foreach (XmlSchemaElement obj in ((XmlSchemaSequence)xsp).Items)
                                {
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Retrieve USERDATA defined in schema
        /// </summary>
        /// <param name="elem">XmlSchemaElement object</param>
        /// <param name="eleName">Element Name</param>
        /// <param name="constraint">Return constraint object</param>
        private void TraceUserData(XmlSchemaElement elem, string eleName, ref ConstraintInfo constraint)
        {
            XmlSchemaType elemType = elem.ElementSchemaType;
            // As in TraceUserDataField, only an anonymous USERDATA type is searched; otherwise
            // FieldType stays unset.
            if (elemType != null && elemType.Name == null)
            {
                XmlSchemaComplexType typ = (XmlSchemaComplexType)elemType;
                XmlSchemaSequence seq = typ.ContentTypeParticle as XmlSchemaSequence;

                foreach (XmlSchemaObject item in seq.Items)
                {
                    XmlSchemaElement itemElement = (XmlSchemaElement)item;
                    // Children are matched by local name against the constraint's FieldName. If
                    // none matches, FieldType is left unchanged.
                    if (itemElement.QualifiedName.Name != eleName)
                    {
                        continue;
                    }
                    // Only complex-typed children, such as those with simple content and
                    // attributes, receive a FieldType.
                    if (!(itemElement.ElementSchemaType is XmlSchemaSimpleType))
                    {
                        if (itemElement.ElementSchemaType is XmlSchemaComplexType)
                        {
                            XmlSchemaComplexType xsct = itemElement.ElementSchemaType as XmlSchemaComplexType;
                            XmlSchemaContentModel xsm = xsct.ContentModel;

                            XmlSchemaDatatype baseType = GetBaseType(xsct);
                            // For example, a child whose simple content extends xs:double gets
                            // "Double". If GetBaseType returns null, this line throws and
                            // GetContraints stops.
                            constraint.FieldType = baseType.TypeCode.ToString();
                        }
                    }
                }
            }
        }
    }
}
