namespace dba2csv;

/// <summary>
/// A category from the archive's header: its id and its long name.
/// </summary>
public class Category
{
    private readonly int id;
    private readonly string name;

    public Category(int id, string name)
    {
        this.id = id;
        this.name = name;
    }

    public int GetId()
    {
        return id;
    }

    public string GetName()
    {
        return name;
    }
}
