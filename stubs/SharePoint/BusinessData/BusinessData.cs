// Stand-in for SharePoint's Business Data Connectivity (Microsoft.BusinessData.*, Microsoft.SharePoint.BusinessData.*):
// the farm file's BusinessData element holds LobSystem (Name) elements with LobSystemInstance (Name) and Entity
// (Namespace, Name) elements; an entity lists its Field (Name, Type, Identifier="true", DisplayName) elements and
// its records as Row elements of Value Name="field" children.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.Runtime;
using Microsoft.SharePoint.BusinessData.MetadataModel;

namespace Microsoft.BusinessData.MetadataModel
{
    public enum MethodInstanceType { Finder = 0, SpecificFinder = 1, IdEnumerator = 4, Creator = 8, Updater = 9, Deleter = 10 }

    public interface IMetadataCatalog
    {
        IEntity GetEntity(string namespaceName, string entityName);
        IRuntimeHelper Helper { get; }
    }

    public interface IRuntimeHelper
    {
        DataTable CreateDataTable(IEntityInstanceEnumerator entityInstanceEnumerator);
    }

    public interface ILobSystem
    {
        string Name { get; }
        IDictionary<string, ILobSystemInstance> GetLobSystemInstances();
        IList<IEntity> GetEntities();
    }

    public interface ILobSystemInstance
    {
        string Name { get; }
    }

    public interface IIdentifier
    {
        string Name { get; }
        Type IdentifierType { get; }
    }

    public interface IEntity
    {
        string Name { get; }
        string Namespace { get; }
        IMetadataCatalog Catalog { get; }
        ILobSystem GetLobSystem();
        IList<IIdentifier> GetIdentifiers();
        IFilterCollection GetDefaultFinderFilters();
        IEntityInstanceEnumerator FindFiltered(IFilterCollection filters, ILobSystemInstance lobSystemInstance);
        IEntityInstance FindSpecific(Identity id, ILobSystemInstance lobSystemInstance);
        IDictionary<string, IMethod> GetMethods();
        IDictionary<string, IMethodInstance> GetMethodInstances(MethodInstanceType methodInstanceType);
    }

    public interface IMethod
    {
        string Name { get; }
        IDictionary<string, IMethodInstance> GetMethodInstances();
    }

    public interface IMethodInstance
    {
        string Name { get; }
        MethodInstanceType MethodInstanceType { get; }
        ITypeDescriptor GetReturnTypeDescriptor();
    }

    public interface ITypeDescriptor
    {
        string Name { get; }
        bool ContainsLocalizedDisplayName();
        string GetLocalizedDisplayName();
        IList<ITypeDescriptor> GetChildTypeDescriptors();
    }
}

namespace Microsoft.BusinessData.Runtime
{
    public class Identity
    {
        public Identity(object[] identifierValues) { IdentifierValues = identifierValues; }

        public object[] IdentifierValues { get; private set; }

        public object[] GetIdentifierValues() { return IdentifierValues; }
    }

    public interface IFilterCollection : IEnumerable
    {
    }

    public interface IEntityInstance
    {
        IEntity Entity { get; }
        object this[string fieldName] { get; }
        DataTable EntityAsFormattedDataTable { get; }
    }

    public interface IEntityInstanceEnumerator : IEnumerator<IEntityInstance>
    {
    }
}

namespace Microsoft.SharePoint.BusinessData.SharedService
{
    public class BdcService : Microsoft.SharePoint.Administration.SPService
    {
        public DatabaseBackedMetadataCatalog GetDatabaseBackedMetadataCatalog(SPServiceContext serviceContext)
        {
            // The serviceContext argument is ignored here: each call gives a new catalog over the
            // farm file's BusinessData element, whereas SharePoint returns the catalog of the BDC
            // service application behind that context.
            return new DatabaseBackedMetadataCatalog();
        }
    }
}

namespace Microsoft.SharePoint.BusinessData.Infrastructure
{
    /// <summary>Encodes an external record's identifier values into the text lists keep (and back), each value with its type.</summary>
    public static class EntityInstanceIdEncoder
    {
        public static string EncodeEntityInstanceId(object[] identifierValues)
        {
            return "__bk" + string.Join("|", identifierValues.Select(v => Type.GetTypeCode(v.GetType()) + ":" + Uri.EscapeDataString(Convert.ToString(v, CultureInfo.InvariantCulture))));
        }

        public static object[] DecodeEntityInstanceId(string encodedId)
        {
            if (encodedId == null || !encodedId.StartsWith("__bk"))
                throw new ArgumentException("The identity " + encodedId + " is not an encoded entity instance id.");
            return encodedId.Substring(4).Split('|').Select(part =>
            {
                int colon = part.IndexOf(':');
                var code = (TypeCode)Enum.Parse(typeof(TypeCode), part.Substring(0, colon));
                return Convert.ChangeType(Uri.UnescapeDataString(part.Substring(colon + 1)), code, CultureInfo.InvariantCulture);
            }).ToArray();
        }
    }
}

namespace Microsoft.SharePoint.BusinessData.Runtime
{
    /// <summary>A record of an external entity: one Row element.</summary>
    public class EntityInstance : IEntityInstance
    {
        private readonly BdcEntity entity;
        private readonly XElement row;

        internal EntityInstance(BdcEntity entity, XElement row)
        {
            this.entity = entity;
            this.row = row;
        }

        public IEntity Entity { get { return entity; } }

        public object this[string fieldName]
        {
            get
            {
                XElement field = entity.Fields.FirstOrDefault(f => FarmStore.Attr(f, "Name") == fieldName);
                XElement value = row.Elements("Value").FirstOrDefault(v => FarmStore.Attr(v, "Name") == fieldName);
                if (field == null || value == null)
                    return null;
                return Convert.ChangeType(value.Value, BdcEntity.TypeOf(field), CultureInfo.InvariantCulture);
            }
        }

        public DataTable EntityAsFormattedDataTable
        {
            get
            {
                DataTable table = entity.NewTable();
                entity.AddRow(table, this);
                return table;
            }
        }
    }
}

namespace Microsoft.SharePoint.BusinessData.MetadataModel
{
    using Microsoft.SharePoint.BusinessData.Runtime;

    public class DatabaseBackedMetadataCatalog : IMetadataCatalog, IRuntimeHelper
    {
        internal DatabaseBackedMetadataCatalog() { }

        internal static XElement Store { get { return FarmStore.Child(FarmStore.Root, "BusinessData"); } }

        public ILobSystem GetLobSystem(string lobSystemName)
        {
            XElement system = Store.Elements("LobSystem").FirstOrDefault(s => FarmStore.Attr(s, "Name") == lobSystemName);
            // SharePoint signals a missing LobSystem with a MetadataObjectNotFoundException; this
            // stub throws ArgumentException instead, so handlers written for the SharePoint
            // exception type won't catch it here.
            if (system == null)
                throw new ArgumentException("Could not find LobSystem with Name '" + lobSystemName + "'.");
            return new BdcLobSystem(system, this);
        }

        public IEntity GetEntity(string namespaceName, string entityName)
        {
            XElement entity = Store.Elements("LobSystem").Elements("Entity").FirstOrDefault(e => FarmStore.Attr(e, "Namespace") == namespaceName && FarmStore.Attr(e, "Name") == entityName);
            // SharePoint throws MetadataObjectNotFoundException with this text; here it is an
            // ArgumentException, so only the message matches.
            if (entity == null)
                throw new ArgumentException("Could not find Entity with Name '" + entityName + "' and Namespace '" + namespaceName + "'.");
            return new BdcEntity(entity, this);
        }

        public IRuntimeHelper Helper { get { return this; } }

        public DataTable CreateDataTable(IEntityInstanceEnumerator entityInstanceEnumerator)
        {
            DataTable table = null;
            while (entityInstanceEnumerator.MoveNext())
            {
                var instance = entityInstanceEnumerator.Current;
                if (table == null)
                    table = ((BdcEntity)instance.Entity).NewTable();
                ((BdcEntity)instance.Entity).AddRow(table, instance);
            }
            return table ?? new DataTable();
        }
    }

    internal class BdcLobSystem : ILobSystem
    {
        private readonly XElement system;
        private readonly DatabaseBackedMetadataCatalog catalog;

        internal BdcLobSystem(XElement system, DatabaseBackedMetadataCatalog catalog)
        {
            this.system = system;
            this.catalog = catalog;
        }

        public string Name { get { return FarmStore.Attr(system, "Name"); } }

        public IDictionary<string, ILobSystemInstance> GetLobSystemInstances()
        {
            List<string> names = system.Elements("LobSystemInstance").Select(i => FarmStore.Attr(i, "Name")).ToList();
            // A system listed with no LobSystemInstance elements gets one instance named as the
            // system itself; SharePoint returns just the instances defined in the model, which may
            // be none.
            if (names.Count == 0)
                names.Add(Name);
            return names.ToDictionary(n => n, n => (ILobSystemInstance)new BdcLobSystemInstance(n));
        }

        public IList<IEntity> GetEntities()
        {
            return system.Elements("Entity").Select(e => (IEntity)new BdcEntity(e, catalog)).ToList();
        }
    }

    internal class BdcLobSystemInstance : ILobSystemInstance
    {
        internal BdcLobSystemInstance(string name) { Name = name; }

        public string Name { get; private set; }
    }

    internal class BdcIdentifier : IIdentifier
    {
        internal BdcIdentifier(string name, Type type)
        {
            Name = name;
            IdentifierType = type;
        }

        public string Name { get; private set; }

        public Type IdentifierType { get; private set; }
    }

    internal class BdcFilters : List<object>, IFilterCollection
    {
    }

    /// <summary>An entity with a finder (ReadList) and a specific finder (ReadItem) over its rows.</summary>
    internal class BdcEntity : IEntity
    {
        private readonly XElement entity;
        private readonly DatabaseBackedMetadataCatalog catalog;

        internal BdcEntity(XElement entity, DatabaseBackedMetadataCatalog catalog)
        {
            this.entity = entity;
            this.catalog = catalog;
        }

        internal IEnumerable<XElement> Fields { get { return entity.Elements("Field"); } }

        internal static Type TypeOf(XElement field) { return Type.GetType(FarmStore.Attr(field, "Type", "System.String")) ?? typeof(string); }

        public string Name { get { return FarmStore.Attr(entity, "Name"); } }

        public string Namespace { get { return FarmStore.Attr(entity, "Namespace"); } }

        public IMetadataCatalog Catalog { get { return catalog; } }

        public ILobSystem GetLobSystem() { return new BdcLobSystem(entity.Parent, catalog); }

        public IList<IIdentifier> GetIdentifiers()
        {
            return Fields.Where(f => FarmStore.Attr(f, "Identifier").ToLowerInvariant() == "true").Select(f => (IIdentifier)new BdcIdentifier(FarmStore.Attr(f, "Name"), TypeOf(f))).ToList();
        }

        /// <summary>
        /// The collection is always empty here, whereas SharePoint returns the filters defined on
        /// the entity's default finder.
        /// </summary>
        public IFilterCollection GetDefaultFinderFilters() { return new BdcFilters(); }

        public IEntityInstanceEnumerator FindFiltered(IFilterCollection filters, ILobSystemInstance lobSystemInstance)
        {
            // Both arguments are ignored: every Row of the entity is returned in file order, with
            // no filtering and no per-instance data, unlike SharePoint, which applies the filter
            // values and queries the given instance.
            return new BdcInstanceEnumerator(entity.Elements("Row").Select(r => (IEntityInstance)new EntityInstance(this, r)).ToList());
        }

        /// <summary>The record whose identifier values are the given ones, or null.</summary>
        public IEntityInstance FindSpecific(Identity id, ILobSystemInstance lobSystemInstance)
        {
            IList<IIdentifier> identifiers = GetIdentifiers();
            foreach (XElement row in entity.Elements("Row"))
            {
                var instance = new EntityInstance(this, row);
                bool same = true;
                for (int i = 0; i < identifiers.Count && i < id.IdentifierValues.Length; i++)
                    same &= Equals(instance[identifiers[i].Name], Convert.ChangeType(id.IdentifierValues[i], identifiers[i].IdentifierType, CultureInfo.InvariantCulture));
                if (same)
                    return instance;
            }
            // SharePoint throws ObjectNotFoundException when no record matches; this stub returns
            // null, so callers that rely on the exception see null instead.
            return null;
        }

        /// <summary>
        /// The method list is fixed at these two for every entity, whatever the entity declares;
        /// SharePoint returns the methods defined in the model.
        /// </summary>
        public IDictionary<string, IMethod> GetMethods()
        {
            return new Dictionary<string, IMethod>
            {
                { "ReadList", new BdcMethod("ReadList", MethodInstanceType.Finder, this) },
                { "ReadItem", new BdcMethod("ReadItem", MethodInstanceType.SpecificFinder, this) },
            };
        }

        public IDictionary<string, IMethodInstance> GetMethodInstances(MethodInstanceType methodInstanceType)
        {
            return GetMethods().Values.SelectMany(m => m.GetMethodInstances()).Where(i => i.Value.MethodInstanceType == methodInstanceType).ToDictionary(i => i.Key, i => i.Value);
        }

        /// <summary>The type descriptor of a record: its fields, each with its display name.</summary>
        internal ITypeDescriptor RecordDescriptor
        {
            get { return new BdcTypeDescriptor(Name, null, Fields.Select(f => (ITypeDescriptor)new BdcTypeDescriptor(FarmStore.Attr(f, "Name"), FarmStore.Attr(f, "DisplayName"), new List<ITypeDescriptor>())).ToList()); }
        }

        internal DataTable NewTable()
        {
            var table = new DataTable(Name);
            foreach (XElement field in Fields)
                table.Columns.Add(FarmStore.Attr(field, "Name"), TypeOf(field));
            return table;
        }

        internal void AddRow(DataTable table, IEntityInstance instance)
        {
            DataRow row = table.NewRow();
            foreach (DataColumn column in table.Columns)
                row[column] = instance[column.ColumnName] ?? DBNull.Value;
            table.Rows.Add(row);
        }
    }

    internal class BdcInstanceEnumerator : IEntityInstanceEnumerator
    {
        private readonly List<IEntityInstance> instances;
        private int position = -1;

        internal BdcInstanceEnumerator(List<IEntityInstance> instances) { this.instances = instances; }

        public IEntityInstance Current { get { return instances[position]; } }

        object IEnumerator.Current { get { return Current; } }

        public bool MoveNext() { return ++position < instances.Count; }

        public void Reset() { position = -1; }

        public void Dispose() { }
    }

    internal class BdcMethod : IMethod
    {
        private readonly MethodInstanceType type;
        private readonly BdcEntity entity;

        internal BdcMethod(string name, MethodInstanceType type, BdcEntity entity)
        {
            Name = name;
            this.type = type;
            this.entity = entity;
        }

        public string Name { get; private set; }

        public IDictionary<string, IMethodInstance> GetMethodInstances()
        {
            return new Dictionary<string, IMethodInstance> { { Name, new BdcMethodInstance(Name, type, entity) } };
        }
    }

    internal class BdcMethodInstance : IMethodInstance
    {
        private readonly BdcEntity entity;

        internal BdcMethodInstance(string name, MethodInstanceType type, BdcEntity entity)
        {
            Name = name;
            MethodInstanceType = type;
            this.entity = entity;
        }

        public string Name { get; private set; }

        public MethodInstanceType MethodInstanceType { get; private set; }

        /// <summary>The return parameter, whose child is the record (a finder's a collection of records).</summary>
        public ITypeDescriptor GetReturnTypeDescriptor()
        {
            return new BdcTypeDescriptor("Return", null, new List<ITypeDescriptor> { entity.RecordDescriptor });
        }
    }

    internal class BdcTypeDescriptor : ITypeDescriptor
    {
        private readonly string displayName;
        private readonly IList<ITypeDescriptor> children;

        internal BdcTypeDescriptor(string name, string displayName, IList<ITypeDescriptor> children)
        {
            Name = name;
            this.displayName = displayName;
            this.children = children;
        }

        public string Name { get; private set; }

        public bool ContainsLocalizedDisplayName() { return !string.IsNullOrEmpty(displayName); }

        public string GetLocalizedDisplayName() { return displayName; }

        public IList<ITypeDescriptor> GetChildTypeDescriptors() { return children; }
    }
}
