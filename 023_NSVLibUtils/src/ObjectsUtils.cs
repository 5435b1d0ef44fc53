namespace NSVLibUtils;

/// <summary>Appends entities to and erases them from a drawing: Design_Assistant's helper (019), under the library's name.</summary>
public class ObjectsUtils : Design_Assistant.ObjectsUtils;
