using System;
using System.Xml;
using System.Xml.Schema;
using System.Collections;
namespace DbLogin.CommonUtils
{
    ///<summary>
    /// Module Name:DbLoginXsdParser
    /// Description: Parse the schema
    /// </summary>
    public class XsdParser
    {
        // Complex types being expanded on the current path, so recursive types stop.
        [ThreadStatic]
        private static Hashtable typesInProgress;
        /// <summary>
        /// The read schema is returned, not the set. Compiling it fills ElementSchemaType,
        /// AttributeUses and ContentTypeParticle, which ProcessElement relies on and which stay
        /// unset without Compile.
        /// </summary>
        private static XmlSchema ReadAndCompileSchema(string fileName)
        {
            // read and compile a .xsd file
            XmlTextReader reader = new XmlTextReader(fileName, new NameTable());
            // No resolver, so external DTDs and entities are not fetched while reading.
            reader.XmlResolver = null;
            // With a handler attached, validation problems are passed to the callback instead of
            // thrown. Reading and compiling go on after them.
            XmlSchema xmlSchema = XmlSchema.Read(reader, new ValidationEventHandler(ValidationCallbackOne));
            // The reader can be closed here because the schema is already fully in memory.
            reader.Close();
            XmlSchemaSet xmlSchemaSet = new XmlSchemaSet();
            xmlSchemaSet.Add(xmlSchema);
            xmlSchemaSet.ValidationEventHandler += new ValidationEventHandler(ValidationCallbackOne);
            xmlSchemaSet.Compile();
            return xmlSchema;
        }
        
        /// <summary>
        /// Validations the callback one.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="System.Xml.Schema.ValidationEventArgs"/> instance containing the event data.</param>
        public static void ValidationCallbackOne(object sender, ValidationEventArgs args)
        {
            // Problems are only printed, never raised, so callers cannot detect an invalid schema.
            Console.WriteLine("Exception Severity: " + args.Severity);
            Console.WriteLine(args.Message);
        }
        
        /// <summary>
        /// visit a document from its root level to lower levels
        /// </summary>
        /// <param name="xsfFilename">The  file name</param>
        public static void TraverseSOM(string xsfFilename)
        {
            // read and compile the schema
            XmlSchema xmlSchema = ReadAndCompileSchema(xsfFilename);
            // Only global elements are roots; nested elements are reached through content
            // particles.
            foreach (XmlSchemaElement element in xmlSchema.Elements.Values)
            {
                ProcessElement(element);
            }
        }
        /// <summary>
        /// Processes the document element.
        /// </summary>
        /// <param name="elem">The element.</param>
        private static void ProcessElement(XmlSchemaElement elem)
        {
            Console.WriteLine("Element: {0}", elem.Name);
            
            // if is attributes of XmlSchemaComplexType               
            if (elem.ElementSchemaType is XmlSchemaComplexType)
            {
                XmlSchemaComplexType complexType = elem.ElementSchemaType as XmlSchemaComplexType;
                if (typesInProgress == null) typesInProgress = new Hashtable();
                if (typesInProgress.Contains(complexType)) return;
                typesInProgress.Add(complexType, null);
                try
                {
                foreach (DictionaryEntry dictEntry in complexType.AttributeUses)
                {
                    // FixedValue is null unless the attribute declares a fixed value.
                    Console.WriteLine("Attribute: {0} Value: {1}",
                        (dictEntry.Value as XmlSchemaAttribute).Name,
                        (dictEntry.Value as XmlSchemaAttribute).FixedValue);
                }
                //process the Content Type Particle
                ProcessSchemaObject(complexType.ContentTypeParticle);
                }
                finally
                {
                    typesInProgress.Remove(complexType);
                }
            }
        }
        /// <summary>
        /// Processes the sequence.
        /// </summary>
        /// <param name="sequence">The sequence.</param>
        private static void ProcessSequence(XmlSchemaSequence sequence)
        {
            Console.WriteLine("Sequence");
            ProcessItemCollection(sequence.Items);
        }
        /// <summary>
        /// Processes the choice.
        /// </summary>
        /// <param name="choice">The choice.</param>
        private static void ProcessChoice(XmlSchemaChoice choice)
        {
            Console.WriteLine("Choice");
            ProcessItemCollection(choice.Items);
        }
        /// <summary>
        /// Processes the item collection.
        /// </summary>
        /// <param name="objs">The objs.</param>
        private static void ProcessItemCollection(XmlSchemaObjectCollection objs)
        {
            foreach (XmlSchemaObject obj in objs)
            {
                ProcessSchemaObject(obj);
            }
        }
        /// <summary>
        /// Processes the schema object.
        /// </summary>
        /// <param name="obj">The obj.</param>
        private static void ProcessSchemaObject(XmlSchemaObject obj)
        {
            // Other particle kinds, such as xs:all, xs:any and the empty particle of empty
            // content, match none of these and print nothing.
            if (obj is XmlSchemaElement) ProcessElement(obj as XmlSchemaElement);
            if (obj is XmlSchemaChoice) ProcessChoice(obj as XmlSchemaChoice);
            if (obj is XmlSchemaSequence) ProcessSequence(obj as XmlSchemaSequence);
        }

        private static void WriteXSDSchema()
        {
        }
    }
}
